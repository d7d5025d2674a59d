''' <summary>
''' Model.API's calls against the stand-in. Model's http has one address, the API server's, which
''' also answers these document-server routes.
''' </summary>
Public Class ModelApiClientTests

    Private Const device As String = "pc"
    Private ReadOnly token As String

    Public Sub New()
        token = New Model.API.login().requestToken(server.userMail, server.userPassword, device, "web", "es").value
    End Sub

    Private Function newFile() As String
        Return DocumentServerClientTests.upload(token, DocumentServerClientTests.unique("m") & ".pdf", DocumentServerClientTests.pdf(1))
    End Function

    <Fact>
    Sub LogsInAndChecksTheToken()
        Dim login As New Model.API.login
        Assert.True(login.tokenIsValid(token, device, "es").success)
        Assert.False(login.requestToken(server.userMail, "mala", device, "web", "es").success)
    End Sub

    <Fact>
    Sub ZaldafenRequestsAndChecksATokenOverTheAPI()
        Dim zaldafen As New Model.zaldafen
        Dim issued As String = zaldafen.requestToken(server.userMail, server.userPassword, device)
        Assert.True(zaldafen.tokenIsValid(issued, device))
        Assert.True(String.IsNullOrEmpty(zaldafen.requestToken(server.userMail, "mala", device)))
        Assert.False(zaldafen.tokenIsValid("otro", device))
    End Sub

    <Fact>
    Sub ReadsTheCurrentUser()
        Assert.Equal(server.userMail, New Model.API.users().getUserByToken(token, device, "es").user.info.mail)
    End Sub

    <Fact>
    Sub AddsAndListsContacts()
        Dim users As New Model.API.users
        ' "&" in the name and "+" in the mail reach the server unchanged.
        Dim mail As String = DocumentServerClientTests.unique("m+c") & "@ejemplo.com"
        Assert.True(users.addContactToUser("1", token, device, "1", "Luis & Ana", mail, "es").success)
        Assert.Equal("Luis & Ana", users.getContacts("1", token, device, "1", "es").contacts.Single(Function(c) c.email = mail).name)
    End Sub

    <Fact>
    Sub ReadsTheCompanies()
        Dim users As New Model.API.users
        Assert.Equal(1, users.getCompaniesToWhichUserBelongs(token, device, "es").companies.Single.companyId)
        Assert.Equal("Empresa", users.getCompanyInfo(token, device, "es", "1").company.name)

    End Sub

    <Fact>
    Sub AddsAndListsGroups()
        Dim groups As New Model.API.groups
        Dim name As String = DocumentServerClientTests.unique("mg")
        Assert.True(groups.addGroupToCompany("1", token, device, "es", name, "Ventas").success)
        Assert.Equal("Ventas", groups.getGroupsFromCompany("1", token, device, "es").groups.Single(Function(g) g.name = name).description)
    End Sub

    <Fact>
    Sub GivesThumbnails()
        Dim sha As String = DocumentServerClientTests.metadata(token, newFile()).SHA
        Assert.Equal(sha, New Model.API.download().getSmallThumbnails(token, device, "es", sha).thumbnails.Single.fileSha)
    End Sub

    <Fact>
    Sub DownloadsFiles()
        Dim id As String = newFile()
        Dim download As New Model.API.download
        Assert.Equal(server.fileBytes(CInt(id)), DocumentServerClientTests.bytes(download.downloadFile(id, token, device, "es")))
        Using archive As New Compression.ZipArchive(download.downloadBulk(token, device, id, "es"))
            Assert.Equal(DocumentServerClientTests.metadata(token, id).name, archive.Entries.Single.Name)
        End Using
    End Sub

    <Fact>
    Sub TrashesAndRestoresAFile()
        Dim id As String = newFile()
        Dim actions As New Model.API.fileActions
        Assert.True(actions.removeFile(token, device, id, "es", "1").success)
        Assert.True(DocumentServerClientTests.metadata(token, id).inTrash)
        Assert.True(actions.restoreFile(token, device, id, "es").success)
        Assert.False(DocumentServerClientTests.metadata(token, id).inTrash)
    End Sub

    <Fact>
    Sub RenamesAFile()
        Dim id As String = newFile()
        Assert.True(New Model.API.fileActions().renameSingleFile(id, token, device, "es", "factura.pdf", "1").success)
        Assert.Equal("factura.pdf", DocumentServerClientTests.metadata(token, id).name)
    End Sub

    <Fact>
    Sub TagsFiles()
        Dim id As String = newFile()
        Assert.Equal("verde", New Model.API.fileActions().tagFiles(token, device, "es", id, "verde", "1").metadata.Single.tag1)
        Assert.Equal("verde", DocumentServerClientTests.metadata(token, id).tag1)
    End Sub

    <Fact>
    Sub EncryptsAFile()
        Dim id As String = newFile()
        Dim encrypted = New Model.API.fileActions().encryptFiles(token, device, "es", id, "secreta", "false", "false", "1").metadata.Single
        Assert.Equal(DocumentServerClientTests.metadata(token, id).name & ".crypt", encrypted.name)
        Assert.NotEqual(server.fileBytes(CInt(id)), server.fileBytes(encrypted.fileId))
        Assert.False(New Model.API.fileActions().decryptFiles(token, device, "es", encrypted.fileId.ToString, "otra", "1").success)
    End Sub

    <Fact>
    Sub ChangesTheOwnerOfAFile()
        Dim id As String = newFile()
        Dim account = DocumentServerClientTests.newAccount()
        Assert.True(New Model.API.fileActions().changeFileOwner(token, device, "es", id, account(3), "1").success)
        Assert.Equal(account(0), DocumentServerClientTests.metadata(token, id).ownerMail)
    End Sub

    <Fact>
    Sub SharesAFileThroughAPublicLink()
        Dim id As String = newFile()
        Dim actions As New Model.API.fileActions
        Dim link = actions.addPublicLink(token, device, id, "", "", "Te lo paso", "1", "1", "es").value
        Assert.Equal({CInt(id)}, link.fileIds)
        Dim shown = actions.getPublicLink(link.linkId, "", "", "x@ejemplo.com").value
        Assert.Equal({"Te lo paso", id}, {shown.message, shown.files.Single.fileId.ToString})
    End Sub

    <Fact>
    Sub SetsAFileAlert()
        Dim id As String = newFile()
        Dim actions As New Model.API.fileActions
        Assert.True(actions.setNotificationForFile(id, server.userMail, token, device, "1", "es", Date.UtcNow.AddDays(1).ToString("s"), "Firmar").success)
        Assert.Equal("Firmar", actions.getNotificationsForFile(id, server.userMail, token, device, "1", "es").notification.message)
    End Sub

    <Fact>
    Sub ManagesDocumentTypes()
        Dim id As String = newFile()
        Dim actions As New Model.API.fileActions
        Dim name As String = DocumentServerClientTests.unique("tipo")
        Assert.True(actions.addDocumentType(token, device, "1", name, "[""Importe""]", "es").success)
        Dim type = actions.getDocumentTypes(token, device, "1", "es").value.Single(Function(t) t.name = name)
        Assert.True(actions.tagDocumentType(token, device, "1", id, type.id.ToString, "[{""name"":""Importe"",""value"":""12""}]", "es").success)
        Dim typed = actions.getDocumentType(id, token, device, "1", "es")
        Assert.Equal(name, typed.docType.name)
        Assert.Equal("12", CType(typed.values.Single, Dictionary(Of String, Object))("value"))
        Assert.True(actions.removeDocumentType(type.id.ToString, token, device, "1", "es").success)
        Assert.DoesNotContain(actions.getDocumentTypes(token, device, "1", "es").value, Function(t) t.name = name)
    End Sub

    <Fact>
    Sub GivesTheFullPreview()
        Dim id As String = DocumentServerClientTests.upload(token, DocumentServerClientTests.unique("p") & ".pdf", DocumentServerClientTests.pdf(2))
        Dim preview = New Model.API.fileActions().getFullPreview(id, token, device, "es", "1", "0", "5").value
        Assert.Equal({"1.png", "2.png"}, preview.fileNames)
        Assert.True(preview.isFullyLoaded)
    End Sub

End Class
