''' <summary>Model's SOAP clients against the stand-in's identity services.</summary>
Public Class SoapClientTests

    Private Shared Function address(ByVal service As String) As ServiceModel.EndpointAddress
        Return New ServiceModel.EndpointAddress(server.baseURL & "soap/" & service)
    End Function

    Private Shared Function token() As String
        Return New Model.ETIDrequestToken.RequestTokenSoapPortClient(New ServiceModel.BasicHttpBinding, address("RequestToken")).Execute("pc", server.userMail, server.userPassword)
    End Function

    <Fact>
    Sub RequestsAToken()
        Dim client As New Model.ETIDrequestToken.RequestTokenSoapPortClient(New ServiceModel.BasicHttpBinding, address("RequestToken"))
        Assert.Contains(client.Execute("pc", server.userMail, server.userPassword), server.validTokens)
        Assert.Equal("", client.Execute("pc", server.userMail, "mala"))
    End Sub

    <Fact>
    Sub ChecksAToken()
        Dim client As New Model.ETIDtokenIsValid.TokenIsValidSoapPortClient(New ServiceModel.BasicHttpBinding, address("TokenIsValid"))
        Assert.True(client.Execute("pc", token(), 1))
        Assert.False(client.Execute("pc", "otro", 1))
    End Sub

    <Fact>
    Sub GetsTheUserOfAToken()
        Dim client As New Model.ETIDgetUserByToken.GetUserByTokenSoapPortClient(New ServiceModel.BasicHttpBinding, address("GetUserByToken"))
        Dim user = client.Execute(token())
        Assert.Equal({"1", server.userMail}, {user.Codigo, user.Correo})
        Assert.Null(client.Execute("otro"))
    End Sub

    <Fact>
    Sub GetsTheExtendedUserOfAToken()
        Dim client As New Model.ETIDgetUserExtendedByToken.GetUserExtendByTokenSoapPortClient(New ServiceModel.BasicHttpBinding, address("GetUserExtendByToken"))
        Dim user = client.Execute(token())
        Assert.Equal({"1", server.userMail}, {user.Codigo, user.Correo})
        Assert.Equal(1L, user.Categoria)
    End Sub

    <Fact>
    Sub AssignsSoftwareToAUser()
        Dim client As New Model.ZALDAFENAssignSoftwareToUser.AssignSoftwareToUserSoapPortClient(New ServiceModel.BasicHttpBinding, address("AssignSoftwareToUser"))
        Dim user As String = DocumentServerClientTests.unique("U"), software As Long = 7, assign As Boolean = True
        client.Execute(user, software, assign)
        Assert.True(assign)
        Assert.Equal({7L}, server.assignedSoftware(user))
        assign = False
        client.Execute(user, software, assign)
        Assert.False(assign)
        Assert.Empty(server.assignedSoftware(user))
    End Sub

End Class
