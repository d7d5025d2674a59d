' Client wrappers for the upload REST endpoints: sending a chunk body under an upload id, two
' commit variants, saving documents from comma-joined MD5 and filename lists, and regenerating a
' preview. Each blocking function builds a query URL, posts it through http.callRESTfunction and
' handles the reply in one of two ways. An empty reply raises the event with Nothing but returns a
' new default object. Any other reply is parsed as JSON, mapped onto the reply type by
' http.deserializeDictionary, passed to the event and then returned. The _async subs run that same
' function on a worker thread through Model.http.runAsyncCall, so their events fire on that
' thread.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Web.Script.Serialization

Namespace API_GARRITO
    ''' <summary>
    ''' Wraps the upload endpoints. Every call is a POST to http.baseURL plus a fixed path, with all
    ''' arguments joined into the query string percent-encoded. Each pair follows one pattern: a blocking
    ''' function that returns the parsed reply and also raises a matching DidFinish event, and an
    ''' _async sub that runs that function on a new thread.
    ''' </summary>
    Public Class upload

        ''' <summary>
        ''' The class holds no state of its own beyond its event subscriptions, so handlers only
        ''' hear calls made through the same instance they are attached to.
        ''' </summary>
        Public Sub New()
        End Sub


        ''' <summary>
        ''' A blocking call raises this event only on an empty or successful reply; if parsing
        ''' throws, no event fires unless the call came through uploadChunk_async.
        ''' </summary>
        Public Event uploadChunkDidFinish(ByVal value As chunkUploadResponse)

        ''' <summary>
        ''' Each argument is replaced by "" when Nothing, because Uri.EscapeDataString throws on a
        ''' null string. Escaping keeps a value from splitting the query: a locale of "en US" is
        ''' sent as "en%20US" and an "&amp;" inside a token becomes "%26". postStream is sent as the
        ''' request body, and largeRequest and the other trailing arguments go to callRESTfunction
        ''' unchanged.
        ''' </summary>
        Public Function uploadChunk(ByVal upload_id As String, ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False) As chunkUploadResponse
            Dim response As String = http.callRESTfunction(http.baseURL & "upload/chunkUpload/?upload_id=" & Uri.EscapeDataString(If(upload_id, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", postStream, Nothing, True, 0, largeRequest)

            ' In Visual Basic, comparing a string with "" with = is also true when it is Nothing,
            ' so a null reply takes this branch too. The event then receives Nothing, but the
            ' caller receives a fresh object, so a caller that checks the return value for Nothing
            ' will never see this failure.
            If response = "" Then
                RaiseEvent uploadChunkDidFinish(Nothing)
                Return New chunkUploadResponse
            End If
            Dim js As New JavaScriptSerializer()
            ' The serializer's default limit of 2,097,152 characters would make a long reply
            ' throw; raising it close to Integer.MaxValue lets large replies parse.
            js.MaxJsonLength = Integer.MaxValue - 3
            ' The reply must be a JSON object. A JSON array or a bare value makes this cast throw,
            ' and malformed text makes DeserializeObject throw. In both cases no event is raised
            ' here and the exception reaches the caller.
            Dim ret As Dictionary(Of String, Object) = CType(js.DeserializeObject(response), Dictionary(Of String, Object))
            ' deserializeDictionary returns Object. The CType on the next line throws
            ' InvalidCastException, before the event is raised, if it returns any other type.
            Dim obj = http.deserializeDictionary(GetType(chunkUploadResponse), ret)
            ' The event runs before the return, so every handler finishes before the caller gets
            ' the value. A handler that throws stops the return. If runAsyncCall catches that as
            ' described above, an async call's listeners can also receive a second, Nothing event.
            RaiseEvent uploadChunkDidFinish(CType(obj, chunkUploadResponse))
            Return CType(obj, chunkUploadResponse)
        End Function

        Public Sub uploadChunk_async(ByVal upload_id As String, ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False)
            ' A new Thread is a foreground thread by default, so the process stays alive until the
            ' request finishes. An exception thrown on this thread is caught by
            ' Model.http.runAsyncCall, which raises uploadChunkDidFinish with Nothing.
            Dim bw As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() uploadChunk(upload_id, companyId, token, deviceId, locale, postStream, largeRequest), Sub() RaiseEvent uploadChunkDidFinish(Nothing)))
            ' The thread is neither kept nor joined, so the caller cannot wait for or cancel the
            ' request; the DidFinish event is the only completion signal. The arguments are
            ' captured by the lambda when this sub runs.
            bw.Start()
        End Sub

        Public Event commitChunkedUploadDidFinish(ByVal value As basicResponse)

        Public Function commitChunkedUpload(ByVal upload_id As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal file_name As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' Unlike uploadChunk, this sends an empty request body, and the company goes in a
            ' fromCompanyId parameter rather than companyId. Parameters are escaped in the same
            ' way, in the order shown.
            Dim response As String = http.callRESTfunction(http.baseURL & "upload/commitChunkedUpload/?upload_id=" & Uri.EscapeDataString(If(upload_id, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&file_name=" & Uri.EscapeDataString(If(file_name, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

            ' As in uploadChunk, a Nothing or empty reply reaches the event as Nothing, while the
            ' caller gets a new basicResponse.
            If response = "" Then
                RaiseEvent commitChunkedUploadDidFinish(Nothing)
                Return New basicResponse
            End If
            Dim js As New JavaScriptSerializer()
            js.MaxJsonLength = Integer.MaxValue - 3
            ' The same rule as in uploadChunk applies here and in every function below: the reply
            ' must be a JSON object.
            Dim ret As Dictionary(Of String, Object) = CType(js.DeserializeObject(response), Dictionary(Of String, Object))
            Dim obj = http.deserializeDictionary(GetType(basicResponse), ret)
            RaiseEvent commitChunkedUploadDidFinish(CType(obj, basicResponse))
            Return CType(obj, basicResponse)
        End Function

        Public Sub commitChunkedUpload_async(ByVal upload_id As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal file_name As String, Optional ByVal largeRequest As Boolean = False)
            ' Same threading as uploadChunk_async: runAsyncCall is given the blocking call and a
            ' fallback that raises this event with Nothing.
            Dim bw As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() commitChunkedUpload(upload_id, token, deviceId, fromCompanyId, locale, file_name, largeRequest), Sub() RaiseEvent commitChunkedUploadDidFinish(Nothing)))
            bw.Start()
        End Sub

        Public Event commitChunkedUpload2DidFinish(ByVal value As integerResponse)

        ''' <summary>
        ''' The query and the empty body match commitChunkedUpload exactly; only the path and the
        ''' reply type integerResponse differ.
        ''' </summary>
        Public Function commitChunkedUpload2(ByVal upload_id As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal file_name As String, Optional ByVal largeRequest As Boolean = False) As integerResponse
            Dim response As String = http.callRESTfunction(http.baseURL & "upload/commitChunkedUpload2/?upload_id=" & Uri.EscapeDataString(If(upload_id, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&file_name=" & Uri.EscapeDataString(If(file_name, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

            ' The caller gets a default integerResponse here, which can't be told apart by type
            ' from a parsed reply.
            If response = "" Then
                RaiseEvent commitChunkedUpload2DidFinish(Nothing)
                Return New integerResponse
            End If
            Dim js As New JavaScriptSerializer()
            js.MaxJsonLength = Integer.MaxValue - 3
            Dim ret As Dictionary(Of String, Object) = CType(js.DeserializeObject(response), Dictionary(Of String, Object))
            Dim obj = http.deserializeDictionary(GetType(integerResponse), ret)
            RaiseEvent commitChunkedUpload2DidFinish(CType(obj, integerResponse))
            Return CType(obj, integerResponse)
        End Function

        Public Sub commitChunkedUpload2_async(ByVal upload_id As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal file_name As String, Optional ByVal largeRequest As Boolean = False)
            ' The worker thread raises commitChunkedUpload2DidFinish, so a UI handler must switch
            ' to its own thread before it touches controls.
            Dim bw As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() commitChunkedUpload2(upload_id, token, deviceId, fromCompanyId, locale, file_name, largeRequest), Sub() RaiseEvent commitChunkedUpload2DidFinish(Nothing)))
            bw.Start()
        End Sub

        Public Event saveEtBoxDocumentsDidFinish(ByVal value As basicResponse)

        Public Function saveEtBoxDocuments(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal etboxFileMD5sSeparatedByComma As String, ByVal filenamesSeparatedByComma As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' Each list is sent as a single value that is not split or checked here.
            ' EscapeDataString turns every comma into %2C, so "a.pdf,b.pdf" travels as
            ' "a.pdf%2Cb.pdf" and is decoded back to commas on the server.
            Dim response As String = http.callRESTfunction(http.baseURL & "upload/saveEtBoxDocuments/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&etboxFileMD5sSeparatedByComma=" & Uri.EscapeDataString(If(etboxFileMD5sSeparatedByComma, "")) & "&filenamesSeparatedByComma=" & Uri.EscapeDataString(If(filenamesSeparatedByComma, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

            ' A Nothing or empty reply raises the event with Nothing and returns a new
            ' basicResponse.
            If response = "" Then
                RaiseEvent saveEtBoxDocumentsDidFinish(Nothing)
                Return New basicResponse
            End If
            Dim js As New JavaScriptSerializer()
            js.MaxJsonLength = Integer.MaxValue - 3
            Dim ret As Dictionary(Of String, Object) = CType(js.DeserializeObject(response), Dictionary(Of String, Object))
            Dim obj = http.deserializeDictionary(GetType(basicResponse), ret)
            RaiseEvent saveEtBoxDocumentsDidFinish(CType(obj, basicResponse))
            Return CType(obj, basicResponse)
        End Function

        Public Sub saveEtBoxDocuments_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal etboxFileMD5sSeparatedByComma As String, ByVal filenamesSeparatedByComma As String, Optional ByVal largeRequest As Boolean = False)
            ' The two lists are captured as whole strings, so changing the caller's variables
            ' after this sub returns has no effect on the request.
            Dim bw As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() saveEtBoxDocuments(token, deviceId, fromCompanyId, locale, etboxFileMD5sSeparatedByComma, filenamesSeparatedByComma, largeRequest), Sub() RaiseEvent saveEtBoxDocumentsDidFinish(Nothing)))
            bw.Start()
        End Sub

        Public Event saveEtBoxDocumentsAndReturnIdDidFinish(ByVal value As ListOfIntegerResponse)

        Public Function saveEtBoxDocumentsAndReturnId(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal etboxFileMD5sSeparatedByComma As String, ByVal filenamesSeparatedByComma As String, Optional ByVal largeRequest As Boolean = False) As ListOfIntegerResponse
            ' The query is built the same way as in saveEtBoxDocuments; only the path and the
            ' ListOfIntegerResponse reply type differ.
            Dim response As String = http.callRESTfunction(http.baseURL & "upload/saveEtBoxDocumentsAndReturnId/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&etboxFileMD5sSeparatedByComma=" & Uri.EscapeDataString(If(etboxFileMD5sSeparatedByComma, "")) & "&filenamesSeparatedByComma=" & Uri.EscapeDataString(If(filenamesSeparatedByComma, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

            ' On an empty reply the caller gets a new ListOfIntegerResponse, not Nothing, while
            ' the event receives Nothing.
            If response = "" Then
                RaiseEvent saveEtBoxDocumentsAndReturnIdDidFinish(Nothing)
                Return New ListOfIntegerResponse
            End If
            Dim js As New JavaScriptSerializer()
            js.MaxJsonLength = Integer.MaxValue - 3
            Dim ret As Dictionary(Of String, Object) = CType(js.DeserializeObject(response), Dictionary(Of String, Object))
            Dim obj = http.deserializeDictionary(GetType(ListOfIntegerResponse), ret)
            RaiseEvent saveEtBoxDocumentsAndReturnIdDidFinish(CType(obj, ListOfIntegerResponse))
            Return CType(obj, ListOfIntegerResponse)
        End Function

        Public Sub saveEtBoxDocumentsAndReturnId_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal etboxFileMD5sSeparatedByComma As String, ByVal filenamesSeparatedByComma As String, Optional ByVal largeRequest As Boolean = False)
            ' runAsyncCall receives the blocking call and a fallback that raises
            ' saveEtBoxDocumentsAndReturnIdDidFinish with Nothing.
            Dim bw As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() saveEtBoxDocumentsAndReturnId(token, deviceId, fromCompanyId, locale, etboxFileMD5sSeparatedByComma, filenamesSeparatedByComma, largeRequest), Sub() RaiseEvent saveEtBoxDocumentsAndReturnIdDidFinish(Nothing)))
            bw.Start()
        End Sub

        Public Event recreatePreviewDidFinish(ByVal value As basicResponse)

        Public Function recreatePreview(ByVal fileId As String, ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' fileId comes first in the query, followed by companyId, token, deviceId and locale.
            ' The body is empty, and each Nothing becomes "" before escaping.
            Dim response As String = http.callRESTfunction(http.baseURL & "upload/recreatePreview/?fileId=" & Uri.EscapeDataString(If(fileId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

            ' A Nothing or empty reply raises the event with Nothing and returns a new
            ' basicResponse.
            If response = "" Then
                RaiseEvent recreatePreviewDidFinish(Nothing)
                Return New basicResponse
            End If
            Dim js As New JavaScriptSerializer()
            js.MaxJsonLength = Integer.MaxValue - 3
            Dim ret As Dictionary(Of String, Object) = CType(js.DeserializeObject(response), Dictionary(Of String, Object))
            Dim obj = http.deserializeDictionary(GetType(basicResponse), ret)
            RaiseEvent recreatePreviewDidFinish(CType(obj, basicResponse))
            Return CType(obj, basicResponse)
        End Function

        Public Sub recreatePreview_async(ByVal fileId As String, ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' As with every other _async sub, this returns as soon as the thread starts, and the
            ' result arrives only through recreatePreviewDidFinish on that thread.
            Dim bw As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() recreatePreview(fileId, companyId, token, deviceId, locale, largeRequest), Sub() RaiseEvent recreatePreviewDidFinish(Nothing)))
            bw.Start()
        End Sub

    End Class
End Namespace
