' Reports to two GET endpoints of the signing process that a document was received or signed at a
' named tablet. Each operation has a blocking function and an _async sub. The blocking function
' builds the query, calls http.callRESTfunction, maps the JSON reply onto a basicResponse and
' raises its finish event. The _async sub runs that function through http.runAsyncCall on a new
' thread.
Imports System.Web.Script.Serialization
Namespace API
Public Class signProcess

    '' DECLARACION DE FUNCIONES, PROPIEDADES Y EVENTOS
    Public Event documentReceivedDidFinish(ByVal value As basicResponse)
    Public Sub documentReceived_async(token As String, documentName As String, tabletName As String, Optional largeRequest As Boolean = False)
        ' Starts the thread and returns at once without joining it, so the caller gets the result
        ' only through documentReceivedDidFinish. The second action given to runAsyncCall raises
        ' that event with Nothing, so handlers must accept a null value.
        Dim task As New System.Threading.Thread(Sub() http.runAsyncCall(Sub() documentReceived(token, documentName, tabletName, largeRequest:=largeRequest), Sub() RaiseEvent documentReceivedDidFinish(Nothing)))
        task.Start()
    End Sub
    Public Event documentSignedDidFinish(ByVal value As basicResponse)
    Public Sub documentSigned_async(token As String, documentName As String, tabletName As String, Optional largeRequest As Boolean = False)
        Dim task As New System.Threading.Thread(Sub() http.runAsyncCall(Sub() documentSigned(token, documentName, tabletName, largeRequest:=largeRequest), Sub() RaiseEvent documentSignedDidFinish(Nothing)))
        task.Start()
    End Sub


    '' IMPLEMENTACION DE FUNCIONES, PROPIEDADES Y EVENTOS 

    Public Function documentReceived(token As String, documentName As String, tabletName As String, Optional largeRequest As Boolean = False) As basicResponse
        ' Each argument passes through If(x, "") because Uri.EscapeDataString throws on Nothing.
        ' Escaping also keeps an "&" or a space in a name from breaking the query: documentName
        ' "a&b.pdf" is sent as "a%26b.pdf".
        Dim response As String = http.callRESTfunction(http.baseURL & "signProcess/documentReceived/?token=" & Uri.EscapeDataString(If(token, "")) & "&documentName=" & Uri.EscapeDataString(If(documentName, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "GET",, , True, , largeRequest)
        ' An empty reply is reported two ways: handlers receive Nothing, while the direct caller
        ' gets a new, empty basicResponse.
        If response = "" Then
            RaiseEvent documentReceivedDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}.DeserializeObject(response)
            Dim value = http.deserializeDictionary(GetType(basicResponse), dict)
            RaiseEvent documentReceivedDidFinish(value)
            Return value
        End If
    End Function
    Public Function documentSigned(token As String, documentName As String, tabletName As String, Optional largeRequest As Boolean = False) As basicResponse
        Dim response As String = http.callRESTfunction(http.baseURL & "signProcess/documentSigned/?token=" & Uri.EscapeDataString(If(token, "")) & "&documentName=" & Uri.EscapeDataString(If(documentName, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "GET",, , True, , largeRequest)
        If response = "" Then
            RaiseEvent documentSignedDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}.DeserializeObject(response)
            Dim value = http.deserializeDictionary(GetType(basicResponse), dict)
            RaiseEvent documentSignedDidFinish(value)
            Return value
        End If
    End Function

End Class
End Namespace
