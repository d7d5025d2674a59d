' Wraps a REST download service. Each operation builds a GET URL from http.baseURL, a path and
' escaped query values, then either parses a JSON reply into a typed object (thumbnail lists, a
' download URL) or fetches a raw Stream. Every operation comes as a pair: a blocking function that
' returns its result and also raises the matching DidFinish event, and an _async sub that runs
' that function on a new thread, so its result reaches callers only through the event. Event
' handlers always get Nothing on failure. The JSON calls still give direct callers an empty
' object, while the stream calls return Nothing.
Imports System.Web.Script.Serialization
Imports System.Collections.Generic
Imports IxneNix.API_GARRITO
Imports System.IO

Namespace API_GARRITO
''' <summary>
''' The class has no fields, so instances share no state between calls, and concurrent _async calls
''' only share whatever Model.http holds.
''' </summary>
Public Class download
    Public Event getSmallThumbnailsDidFinish(value As listOfThumbnails)
    Public Function getSmallThumbnails(companyId As String, token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False) As listOfThumbnails
        ' Each query value is escaped, and Nothing becomes an empty value. For example, token "a
        ' b" with deviceId Nothing yields "token=a%20b&deviceId=".
        Dim response = http.callRESTfunction(http.baseURL & "download/small_thumbnails/" & companyId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&shaCommaSeparated=" & Uri.EscapeDataString(If(shaCommaSeparated, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
        ' An empty reply is treated as failure. Handlers receive Nothing, but the direct caller
        ' receives a new empty listOfThumbnails, so a Nothing check on the return value cannot
        ' detect the failure.
        If response = "" Then
            RaiseEvent getSmallThumbnailsDidFinish(Nothing)
            Return New listOfThumbnails()
        Else
            ' MaxJsonLength is raised far above the serializer's default so large thumbnail
            ' payloads are not rejected. The top-level JSON must be an object, or the conversion
            ' to Dictionary throws.
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(response)
            Dim retour = http.deserializeDictionary(GetType(listOfThumbnails), dict)
            ' The event fires before the return, on whichever thread called the function, so in
            ' synchronous use the handlers run before the caller gets the value.
            RaiseEvent getSmallThumbnailsDidFinish(retour)
            Return retour
        End If
    End Function
    ''' <summary>
    ''' Returns at once. The result arrives only through getSmallThumbnailsDidFinish, raised on the
    ''' new worker thread, so Windows Forms handlers must marshal to the UI thread before touching
    ''' controls. An exception on the worker thread makes the event arrive with Nothing
    ''' (Model.http.runAsyncCall).
    ''' </summary>
    Public Sub getSmallThumbnails_async(companyId As String, token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False)
        Dim theThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getSmallThumbnails(companyId, token, deviceId, locale, shaCommaSeparated, largeRequest), Sub() RaiseEvent getSmallThumbnailsDidFinish(Nothing)))
        theThread.Start()
    End Sub

    Public Event getBigThumbnailsDidFinish(value As listOfThumbnails)
    ''' <summary>
    ''' This is identical to getSmallThumbnails except for the big_thumbnails path segment,
    ''' including the empty-object return on an empty reply.
    ''' </summary>
    Public Function getBigThumbnails(companyId As String, token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False) As listOfThumbnails
        Dim response = http.callRESTfunction(http.baseURL & "download/big_thumbnails/" & companyId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&shaCommaSeparated=" & Uri.EscapeDataString(If(shaCommaSeparated, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
        If response = "" Then
            RaiseEvent getBigThumbnailsDidFinish(Nothing)
            Return New listOfThumbnails()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(response)
            Dim retour = http.deserializeDictionary(GetType(listOfThumbnails), dict)
            RaiseEvent getBigThumbnailsDidFinish(retour)
            Return retour
        End If
    End Function
    Public Sub getBigThumbnails_async(companyId As String, token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False)
        ' As with the small thumbnails, runAsyncCall's second delegate raises the event with
        ' Nothing if the call throws on the worker thread.
        Dim theThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getBigThumbnails(companyId, token, deviceId, locale, shaCommaSeparated, largeRequest), Sub() RaiseEvent getBigThumbnailsDidFinish(Nothing)))
        theThread.Start()
    End Sub

    Public Event downloadFileDidFinish(value As Stream)
    ''' <summary>
    ''' Unlike the thumbnail calls, a failed download returns Nothing as well as passing Nothing to
    ''' the event.
    ''' </summary>
    Public Function downloadFile(fileId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False) As Stream
        ' downloadStream yields either a Stream or Nothing. Nothing is the only failure signal
        ' checked here.
        Dim retour = Model.http.downloadStream(http.baseURL & "download/files/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", largeRequest)
        If retour Is Nothing Then
            RaiseEvent downloadFileDidFinish(Nothing)
            Return Nothing
        Else
            ' Handlers and the caller receive the same Stream instance, so any handler that reads
            ' it advances the position the caller later sees.
            RaiseEvent downloadFileDidFinish(retour)
            Return retour
        End If
    End Function
    Public Sub downloadFile_async(fileId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False)
        ' This thread calls downloadFile directly, without runAsyncCall, so an exception thrown
        ' here produces no fallback event with Nothing.
        Dim theThread As New System.Threading.Thread(Sub() downloadFile(fileId, token, deviceId, locale, largeRequest))
        theThread.Start()
    End Sub

    Public Event getDownloadURLDidFinish(value As stringResponse)
    ''' <summary>
    ''' The reply is parsed as JSON into a stringResponse. An empty reply gives handlers Nothing and
    ''' the caller a new empty stringResponse.
    ''' </summary>
    Public Function getDownloadURL(fileId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False) As stringResponse
        Dim response = http.callRESTfunction(http.baseURL & "download/getURL/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
        If response = "" Then
            RaiseEvent getDownloadURLDidFinish(Nothing)
            Return New stringResponse()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(response)
            Dim retour = http.deserializeDictionary(GetType(stringResponse), dict)
            RaiseEvent getDownloadURLDidFinish(retour)
            Return retour
        End If
    End Function
    Public Sub getDownloadURL_async(fileId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False)
        ' This wraps the call in runAsyncCall, like the thumbnail calls, so a thrown exception
        ' still ends with getDownloadURLDidFinish(Nothing).
        Dim theThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getDownloadURL(fileId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getDownloadURLDidFinish(Nothing)))
        theThread.Start()
    End Sub

    Public Event downloadBulkDidFinish(value As Stream)
    Public Function downloadBulk(token As String, deviceId As String, fileIdsSeparatedByComma As String, locale As String, Optional largeRequest As Boolean = False) As Stream
        ' There is no file id in the path. The whole comma-separated id list travels as one
        ' escaped query value, for example "12,34" sent as a single fileIdsSeparatedByComma
        ' parameter.
        Dim retour = Model.http.downloadStream(http.baseURL & "download/bulk/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", largeRequest)
        If retour Is Nothing Then
            RaiseEvent downloadBulkDidFinish(Nothing)
            Return Nothing
        Else
            RaiseEvent downloadBulkDidFinish(retour)
            Return retour
        End If
    End Function
    Public Sub downloadBulk_async(token As String, deviceId As String, fileIdsSeparatedByComma As String, locale As String, Optional largeRequest As Boolean = False)
        ' The call runs on the new thread without runAsyncCall, so downloadBulkDidFinish fires
        ' only if downloadBulk itself returns.
        Dim theThread As New System.Threading.Thread(Sub() downloadBulk(token, deviceId, fileIdsSeparatedByComma, locale, largeRequest))
        theThread.Start()
    End Sub

    Public Event downloadPublicFileDidFinish(value As Stream)
    ''' <summary>
    ''' No token or deviceId is sent; the request is identified by linkId, jsoninfo and
    ''' recipientMail. A failed download returns Nothing.
    ''' </summary>
    Public Function downloadPublicFile(fileId As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False) As Stream
        ' fileId goes into the path, and linkId, jsoninfo and recipientMail are each escaped
        ' separately. A jsoninfo holding JSON text is therefore sent percent-encoded.
        Dim retour = Model.http.downloadStream(http.baseURL & "download/publicFiles/" & fileId & "/?linkId=" & Uri.EscapeDataString(If(linkId, "")) & "&jsoninfo=" & Uri.EscapeDataString(If(jsoninfo, "")) & "&recipientMail=" & Uri.EscapeDataString(If(recipientMail, "")) & "", largeRequest)
        If retour Is Nothing Then
            RaiseEvent downloadPublicFileDidFinish(Nothing)
            Return Nothing
        Else
            ' The returned stream is the same object the handlers received, as in downloadFile.
            RaiseEvent downloadPublicFileDidFinish(retour)
            Return retour
        End If
    End Function
    Public Sub downloadPublicFile_async(fileId As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False)
        ' There is no runAsyncCall wrapper here, so no fallback event fires if downloadPublicFile
        ' throws.
        Dim theThread As New System.Threading.Thread(Sub() downloadPublicFile(fileId, linkId, jsoninfo, recipientMail, largeRequest))
        theThread.Start()
    End Sub

    Public Event downloadPublicBulkDidFinish(value As Stream)
    Public Function downloadPublicBulk(fileIdsSeparatedByComma As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False) As Stream
        ' This combines the bulk and public forms: the id list and the link fields are all query
        ' values, and no token or deviceId is sent.
        Dim retour = Model.http.downloadStream(http.baseURL & "download/publicBulk/?fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&linkId=" & Uri.EscapeDataString(If(linkId, "")) & "&jsoninfo=" & Uri.EscapeDataString(If(jsoninfo, "")) & "&recipientMail=" & Uri.EscapeDataString(If(recipientMail, "")) & "", largeRequest)
        If retour Is Nothing Then
            RaiseEvent downloadPublicBulkDidFinish(Nothing)
            Return Nothing
        Else
            RaiseEvent downloadPublicBulkDidFinish(retour)
            Return retour
        End If
    End Function
    Public Sub downloadPublicBulk_async(fileIdsSeparatedByComma As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False)
        ' As with the other stream calls, the worker thread calls the function directly, and the
        ' result arrives only through downloadPublicBulkDidFinish.
        Dim theThread As New System.Threading.Thread(Sub() downloadPublicBulk(fileIdsSeparatedByComma, linkId, jsoninfo, recipientMail, largeRequest))
        theThread.Start()
    End Sub

End Class
End Namespace
