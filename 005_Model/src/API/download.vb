' Wraps the server's download endpoints: two thumbnail queries that parse a JSON reply into a
' listOfThumbnails, and four file downloads that return a raw stream, for single or bulk files and
' for token-based or public-link access. Each operation has a synchronous function that builds the
' URL, calls Model.http, raises its matching DidFinish event and returns the same value. Each also
' has an _async sub that runs that function on a newly started thread. With the async variants the
' return value is dropped, so the event, raised on the worker thread, is the only way to get the
' result.
Imports System.Web.Script.Serialization

Namespace API
''' <summary>
''' Instances hold no state beyond their events, so calls are independent and several may run at
''' once. A subscriber receives every finish event of one kind with no way to tell which request it
''' answers.
''' </summary>
Public Class download

    Public Sub getSmallThumbnails_async(token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False)
        ' The thumbnail variants wrap the call in http.runAsyncCall and pass a second delegate
        ' that raises the finish event with Nothing; the list the function returns is discarded.
        Dim t1 As New Threading.Thread(Sub() http.runAsyncCall(Sub() getSmallThumbnails(token, deviceId, locale, shaCommaSeparated, largeRequest), Sub() RaiseEvent getSmallThumbnailsDidFinish(Nothing)))
        t1.Start()
    End Sub

    ''' <summary>
    ''' Raised on whichever thread ran getSmallThumbnails. After an _async call that is the worker
    ''' thread, so handlers run there, not on the caller's thread.
    ''' </summary>
    Public Event getSmallThumbnailsDidFinish(value As Model.API.listOfThumbnails)

    Public Function getSmallThumbnails(token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False) As Model.API.listOfThumbnails
        ' Arguments are joined into the query text percent-encoded.
        Dim answere As String = Model.http.callRESTfunction(Model.http.baseURL & "download/small_thumbnails/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&shaCommaSeparated=" & Uri.EscapeDataString(If(shaCommaSeparated, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
        ' An empty reply gives two different results: the event carries Nothing, while the caller
        ' gets a new empty listOfThumbnails. Event handlers must therefore check for Nothing.
        If answere = "" Then
            RaiseEvent getSmallThumbnailsDidFinish(Nothing)
            Return New Model.API.listOfThumbnails
        End If
        Dim oJavascriptSerializer As JavaScriptSerializer = New JavaScriptSerializer()
        ' The default JavaScriptSerializer limit is about two million characters. Raising it close
        ' to Int32.MaxValue lets replies for many SHA values parse instead of throwing.
        oJavascriptSerializer.MaxJsonLength = Int32.MaxValue - 3
        ' DeserializeObject returns Object, and this assignment converts it implicitly. A reply
        ' whose top level is a JSON array or scalar fails here with an InvalidCastException, and
        ' no finish event is raised from this function.
        Dim lastDict As Dictionary(Of String, Object) = oJavascriptSerializer.DeserializeObject(answere)
        Dim returnObj = Model.http.deserializeDictionary(GetType(Model.API.listOfThumbnails), lastDict)
        RaiseEvent getSmallThumbnailsDidFinish(returnObj)
        Return returnObj
    End Function

    Public Sub getBigThumbnails_async(token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False)
        Dim t1 As New Threading.Thread(Sub() http.runAsyncCall(Sub() getBigThumbnails(token, deviceId, locale, shaCommaSeparated, largeRequest), Sub() RaiseEvent getBigThumbnailsDidFinish(Nothing)))
        t1.Start()
    End Sub

    Public Event getBigThumbnailsDidFinish(value As Model.API.listOfThumbnails)

    ''' <summary>
    ''' Identical to getSmallThumbnails except for the big_thumbnails endpoint and its own event.
    ''' Changes to parsing or empty-reply handling have to be made in both.
    ''' </summary>
    Public Function getBigThumbnails(token As String, deviceId As String, locale As String, shaCommaSeparated As String, Optional largeRequest As Boolean = False) As Model.API.listOfThumbnails
        Dim answere As String = Model.http.callRESTfunction(Model.http.baseURL & "download/big_thumbnails/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&shaCommaSeparated=" & Uri.EscapeDataString(If(shaCommaSeparated, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
        If answere = "" Then
            RaiseEvent getBigThumbnailsDidFinish(Nothing)
            Return New Model.API.listOfThumbnails
        End If
        Dim oJavascriptSerializer As JavaScriptSerializer = New JavaScriptSerializer()
        oJavascriptSerializer.MaxJsonLength = Int32.MaxValue - 3
        Dim lastDict As Dictionary(Of String, Object) = oJavascriptSerializer.DeserializeObject(answere)
        Dim returnObj = Model.http.deserializeDictionary(GetType(Model.API.listOfThumbnails), lastDict)
        RaiseEvent getBigThumbnailsDidFinish(returnObj)
        Return returnObj
    End Function

    Public Sub downloadFile_async(fileId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False)
        ' Unlike the thumbnail variants, this thread runs downloadFile directly, without
        ' http.runAsyncCall, so no fallback event is raised if downloadFile throws.
        Dim t1 As New Threading.Thread(Sub() downloadFile(fileId, token, deviceId, locale, largeRequest))
        t1.Start()
    End Sub

    ''' <summary>
    ''' Handlers receive the same stream object that downloadFile returns.
    ''' </summary>
    Public Event downloadFileDidFinish(value As System.IO.Stream)

    Public Function downloadFile(fileId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False) As System.IO.Stream
        ' fileId is placed in the path without percent-encoding, unlike the query values, so it
        ' reaches the server exactly as passed. A Nothing fileId concatenates as an empty string
        ' and leaves an empty path segment.
        Dim returnObj = Model.http.downloadStream(Model.http.baseURL & "download/files/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", largeRequest)
        ' When the download fails both the event and the return value are Nothing, unlike the thumbnail
        ' calls, which return an empty list.
        If returnObj Is Nothing Then
            RaiseEvent downloadFileDidFinish(Nothing)
            Return Nothing
        End If
        RaiseEvent downloadFileDidFinish(returnObj)
        Return returnObj
    End Function

    Public Sub downloadBulk_async(token As String, deviceId As String, fileIdsSeparatedByComma As String, locale As String, Optional largeRequest As Boolean = False)
        ' As with downloadFile_async, there is no runAsyncCall wrapper, and the
        ' downloadBulkDidFinish event is the only way to receive the stream.
        Dim t1 As New Threading.Thread(Sub() downloadBulk(token, deviceId, fileIdsSeparatedByComma, locale, largeRequest))
        t1.Start()
    End Sub

    Public Event downloadBulkDidFinish(value As System.IO.Stream)

    Public Function downloadBulk(token As String, deviceId As String, fileIdsSeparatedByComma As String, locale As String, Optional largeRequest As Boolean = False) As System.IO.Stream
        ' File ids go in as one comma-separated string, with the same failure handling as
        ' downloadFile.
        Dim returnObj = Model.http.downloadStream(Model.http.baseURL & "download/bulk/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", largeRequest)
        If returnObj Is Nothing Then
            RaiseEvent downloadBulkDidFinish(Nothing)
            Return Nothing
        End If
        RaiseEvent downloadBulkDidFinish(returnObj)
        Return returnObj
    End Function


    Public Sub downloadPublicFile_async(fileId As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False)
        Dim t1 As New Threading.Thread(Sub() downloadPublicFile(fileId, linkId, jsoninfo, recipientMail, largeRequest))
        t1.Start()
    End Sub
    Public Event downloadPublicFileDidFinish(value As System.IO.Stream)
    ''' <summary>
    ''' This public-link variant sends no token or deviceId; the request is identified by linkId,
    ''' jsoninfo and recipientMail, each percent-encoded. fileId again goes unencoded into the path.
    ''' </summary>
    Public Function downloadPublicFile(fileId As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False) As System.IO.Stream
        Dim returnObj = Model.http.downloadStream(Model.http.baseURL & "download/publicFiles/" & fileId & "/?linkId=" & Uri.EscapeDataString(If(linkId, "")) & "&jsoninfo=" & Uri.EscapeDataString(If(jsoninfo, "")) & "&recipientMail=" & Uri.EscapeDataString(If(recipientMail, "")) & "", largeRequest)
        If returnObj Is Nothing Then
            RaiseEvent downloadPublicFileDidFinish(Nothing)
            Return Nothing
        End If
        RaiseEvent downloadPublicFileDidFinish(returnObj)
        Return returnObj
    End Function

    Public Sub downloadPublicBulk_async(fileIdsSeparatedByComma As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False)
        Dim t1 As New Threading.Thread(Sub() downloadPublicBulk(fileIdsSeparatedByComma, linkId, jsoninfo, recipientMail, largeRequest))
        t1.Start()
    End Sub
    Public Event downloadPublicBulkDidFinish(value As System.IO.Stream)
    ''' <summary>
    ''' Bulk counterpart of downloadPublicFile. Here the ids travel in the query and are encoded, so
    ''' "a1,b2" is sent as a1%2Cb2.
    ''' </summary>
    Public Function downloadPublicBulk(fileIdsSeparatedByComma As String, linkId As String, jsoninfo As String, recipientMail As String, Optional largeRequest As Boolean = False) As System.IO.Stream
        Dim returnObj = Model.http.downloadStream(Model.http.baseURL & "download/publicBulk/?fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&linkId=" & Uri.EscapeDataString(If(linkId, "")) & "&jsoninfo=" & Uri.EscapeDataString(If(jsoninfo, "")) & "&recipientMail=" & Uri.EscapeDataString(If(recipientMail, "")) & "", largeRequest)
        If returnObj Is Nothing Then
            RaiseEvent downloadPublicBulkDidFinish(Nothing)
            Return Nothing
        End If
        RaiseEvent downloadPublicBulkDidFinish(returnObj)
        Return returnObj
    End Function


End Class
End Namespace
