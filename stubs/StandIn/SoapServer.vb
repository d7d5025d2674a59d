Imports System.Xml.Linq

''' <summary>
''' The identity SOAP services (below soap/): a request's wrapper element names the operation, and
''' the reply is that wrapper with "Response" added, in the request's namespace.
''' </summary>
Partial Public Class ApiServer

    Private Shared ReadOnly envelope As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    ''' <summary>The software assigned to each user code.</summary>
    Public ReadOnly Property assignedSoftware As New Dictionary(Of String, List(Of Long))

    Private Function soap(ByVal request As String) As XDocument
        Dim call_ = XDocument.Parse(request).Root.Element(envelope + "Body").Elements.First
        Dim ns As XNamespace = call_.Name.Namespace
        Dim arg = Function(name As String) CStr(call_.Element(ns + name))
        Dim answer As New List(Of XElement)
        Select Case call_.Name.LocalName
            Case "RequestToken.Execute"
                Dim a = accountOf(arg("User"))
                answer.Add(New XElement(ns + "Token", If(a IsNot Nothing AndAlso a.password = arg("Password"), newToken(a.mail), "")))
            Case "TokenIsValid.Execute"
                answer.Add(New XElement(ns + "Access", If(validTokens.Contains(arg("Token")), "true", "false")))
            Case "GetUserByToken.Execute", "GetUserExtendByToken.Execute"
                If validTokens.Contains(arg("Token")) Then
                    Dim a = tokenAccount(arg("Token"))
                    answer.Add(New XElement(ns + "Userinfo", New XElement(ns + "Codigo", a.idUser), New XElement(ns + "Usuario", a.name), New XElement(ns + "Correo", a.mail), New XElement(ns + "Categoria", a.companyId)))
                End If
            Case "AssignSoftwareToUser.Execute"
                Dim software As Long = CLng(arg("Softcod"))
                If Not assignedSoftware.ContainsKey(arg("Usercod")) Then assignedSoftware(arg("Usercod")) = New List(Of Long)
                assignedSoftware(arg("Usercod")).Remove(software)
                If CBool(arg("Asigna")) Then assignedSoftware(arg("Usercod")).Add(software)
                answer.AddRange({New XElement(ns + "Usercod", arg("Usercod")), New XElement(ns + "Softcod", software), New XElement(ns + "Asigna", If(assignedSoftware(arg("Usercod")).Contains(software), "true", "false"))})
        End Select
        Return New XDocument(New XElement(envelope + "Envelope", New XElement(envelope + "Body", New XElement(ns + (call_.Name.LocalName & "Response"), answer))))
    End Function

End Class
