' Wraps the upload endpoints: sending a file in chunks and committing it, committing from a
' base64-encoded URL, and posting or updating a form. Each operation pairs a blocking function
' with an _async sub that runs it on a new thread through http.runAsyncCall. The blocking function
' POSTs to http.baseURL with escaped query parameters, turns the JSON reply into a basicResponse
' or chunkUploadResponse and raises its finish event. uploadChunk and commitChunkedUpload both
' take an upload_id and pass it through unchanged.
Imports System.Web.Script.Serialization
Namespace API
Public Class upload

    '' DECLARACION DE FUNCIONES, PROPIEDADES Y EVENTOS
    Public Event commitChunkedUploadDidFinish(ByVal value As basicResponse)
    Public Sub commitChunkedUpload_async(upload_id As String, token As String, deviceId As String, name As String, tabletName As String, Optional largeRequest As Boolean = False)
        ' Returns as soon as the thread starts, so the result arrives only through
        ' commitChunkedUploadDidFinish. The second runAsyncCall action can also raise that event
        ' with Nothing.
        Dim task As New System.Threading.Thread(Sub() http.runAsyncCall(Sub() commitChunkedUpload(upload_id, token, deviceId, name, tabletName, largeRequest:=largeRequest), Sub() RaiseEvent commitChunkedUploadDidFinish(Nothing)))
        task.Start()
    End Sub
    Public Event commitFromURLDidFinish(ByVal value As basicResponse)
    Public Sub commitFromURL_async(b64_url As String, name As String, token As String, deviceId As String, tabletName As String, Optional largeRequest As Boolean = False)
        Dim task As New System.Threading.Thread(Sub() http.runAsyncCall(Sub() commitFromURL(b64_url, name, token, deviceId, tabletName, largeRequest:=largeRequest), Sub() RaiseEvent commitFromURLDidFinish(Nothing)))
        task.Start()
    End Sub
    Public Event uploadChunkDidFinish(ByVal value As chunkUploadResponse)
    Public Sub uploadChunk_async(upload_id As String, token As String, deviceId As String, postStream As String, Optional largeRequest As Boolean = False)
        ' This is the only operation whose event carries a chunkUploadResponse. Each call starts
        ' its own unjoined thread, so nothing in this class keeps several chunks sent this way in
        ' order.
        Dim task As New System.Threading.Thread(Sub() http.runAsyncCall(Sub() uploadChunk(upload_id, token, deviceId, postStream, largeRequest:=largeRequest), Sub() RaiseEvent uploadChunkDidFinish(Nothing)))
        task.Start()
    End Sub
    Public Event uploadFormDidFinish(ByVal value As basicResponse)
    Public Sub uploadForm_async(token As String, deviceId As String, postStream As String, Optional largeRequest As Boolean = False)
        Dim task As New System.Threading.Thread(Sub() http.runAsyncCall(Sub() uploadForm(token, deviceId, postStream, largeRequest:=largeRequest), Sub() RaiseEvent uploadFormDidFinish(Nothing)))
        task.Start()
    End Sub
    Public Event updateFormDidFinish(ByVal value As basicResponse)
    Public Sub updateForm_async(token As String, deviceId As String, postStream As String, Optional largeRequest As Boolean = False)
        Dim task As New System.Threading.Thread(Sub() http.runAsyncCall(Sub() updateForm(token, deviceId, postStream, largeRequest:=largeRequest), Sub() RaiseEvent updateFormDidFinish(Nothing)))
        task.Start()
    End Sub


    '' IMPLEMENTACION DE FUNCIONES, PROPIEDADES Y EVENTOS 

    Public Function commitChunkedUpload(upload_id As String, token As String, deviceId As String, name As String, tabletName As String, Optional largeRequest As Boolean = False) As basicResponse
        ' Every parameter goes in the query string, and no body argument is passed, unlike
        ' uploadChunk and the form calls. Nothing becomes "" before escaping, so a missing name is
        ' sent as an empty name= rather than left out.
        Dim response As String = http.callRESTfunction(http.baseURL & "upload/commitChunkedUpload/?upload_id=" & Uri.EscapeDataString(If(upload_id, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "POST",, , True, , largeRequest)
        ' On an empty reply, event handlers see Nothing while the direct caller gets an empty
        ' basicResponse.
        If response = "" Then
            RaiseEvent commitChunkedUploadDidFinish(Nothing)
            Return New basicResponse()
        Else
            ' MaxJsonLength is raised close to Int32.MaxValue so that long replies are not
            ' rejected under the serializer's much smaller default limit. A reply whose top level
            ' is not a JSON object fails the conversion to Dictionary and throws here.
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}.DeserializeObject(response)
            Dim value = http.deserializeDictionary(GetType(basicResponse), dict)
            RaiseEvent commitChunkedUploadDidFinish(value)
            Return value
        End If
    End Function
    Public Function commitFromURL(b64_url As String, name As String, token As String, deviceId As String, tabletName As String, Optional largeRequest As Boolean = False) As basicResponse
        ' b64_url is placed in the query percent-encoded, so its "+", "/" and "=" arrive as sent.
        Dim response As String = http.callRESTfunction(http.baseURL & "upload/commitFromURL/?b64_url=" & Uri.EscapeDataString(If(b64_url, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "POST",, , True, , largeRequest)
        If response = "" Then
            RaiseEvent commitFromURLDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}.DeserializeObject(response)
            Dim value = http.deserializeDictionary(GetType(basicResponse), dict)
            RaiseEvent commitFromURLDidFinish(value)
            Return value
        End If
    End Function
    Public Function uploadChunk(upload_id As String, token As String, deviceId As String, postStream As String, Optional largeRequest As Boolean = False) As chunkUploadResponse
        ' postStream is handed to callRESTfunction as the request body, while upload_id, token and
        ' deviceId stay in the query. For example, upload_id "u 1" is sent as upload_id=u%201.
        Dim response As String = http.callRESTfunction(http.baseURL & "upload/chunkUpload/?upload_id=" & Uri.EscapeDataString(If(upload_id, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "", "POST", postStream, , True, , largeRequest)
        If response = "" Then
            RaiseEvent uploadChunkDidFinish(Nothing)
            Return New chunkUploadResponse()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}.DeserializeObject(response)
            ' Only this function casts the deserialized object explicitly, to chunkUploadResponse,
            ' the type its event and return value use.
            Dim value = CType(http.deserializeDictionary(GetType(chunkUploadResponse), dict), chunkUploadResponse)
            RaiseEvent uploadChunkDidFinish(value)
            Return value
        End If
    End Function
    Public Function uploadForm(token As String, deviceId As String, postStream As String, Optional largeRequest As Boolean = False) As basicResponse
        ' Posts postStream as the body to the formUpload path, whose name differs from this
        ' method's name.
        Dim response As String = http.callRESTfunction(http.baseURL & "upload/formUpload/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "", "POST", postStream, , True, , largeRequest)
        If response = "" Then
            RaiseEvent uploadFormDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}.DeserializeObject(response)
            Dim value = http.deserializeDictionary(GetType(basicResponse), dict)
            RaiseEvent uploadFormDidFinish(value)
            Return value
        End If
    End Function
    Public Function updateForm(token As String, deviceId As String, postStream As String, Optional largeRequest As Boolean = False) As basicResponse
        ' Has the same request shape as uploadForm, so the two differ only in the endpoint path,
        ' updateForm.
        Dim response As String = http.callRESTfunction(http.baseURL & "upload/updateForm/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "", "POST", postStream, , True, , largeRequest)
        If response = "" Then
            RaiseEvent updateFormDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}.DeserializeObject(response)
            Dim value = http.deserializeDictionary(GetType(basicResponse), dict)
            RaiseEvent updateFormDidFinish(value)
            Return value
        End If
    End Function

End Class
End Namespace
