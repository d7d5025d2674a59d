''' <summary>IxneNix.API_GARRITO's calls against the stand-in document server.</summary>
Public Class DocumentServerClientTests

    Private Const device As String = "pc"
    Private ReadOnly token As String

    Public Sub New()
        token = New IxneNix.API_GARRITO.login().requestToken(server.userMail, server.userPassword, device, "web", "es").value
    End Sub

    Public Shared Function unique(ByVal prefix As String) As String
        Return prefix & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ''' <summary>Uploads the bytes in two chunks, as IxneNix's upload window does, and returns the new file's id.</summary>
    Public Shared Function upload(ByVal token As String, ByVal name As String, ByVal data As Byte()) As String
        Dim uploader As New IxneNix.API_GARRITO.upload
        Dim half As Integer = data.Length \ 2
        Dim id As String = uploader.uploadChunk("", "1", token, device, "es", "base64chunk=" & Convert.ToBase64String(data, 0, half)).upload_id
        uploader.uploadChunk(id, "1", token, device, "es", "base64chunk=" & Convert.ToBase64String(data, half, data.Length - half))
        Return uploader.commitChunkedUpload2(id, token, device, "1", "es", name).value.ToString
    End Function

    Public Shared Function pdf(ByVal pages As Integer) As Byte()
        Using output As New MemoryStream
            Dim document As New iTextSharp.text.Document
            iTextSharp.text.pdf.PdfWriter.GetInstance(document, output)
            document.Open()
            For i As Integer = 1 To pages
                document.NewPage()
                document.Add(New iTextSharp.text.Paragraph("Página " & i))
            Next
            document.Close()
            Return output.ToArray
        End Using
    End Function

    Private Function newFile() As String
        Return upload(token, unique("doc") & ".pdf", pdf(1))
    End Function

    Public Shared Function metadata(ByVal token As String, ByVal fileId As String) As IxneNix.API_GARRITO.gdFileInfo
        Return New IxneNix.API_GARRITO.metadata().getSpecificDocuments(fileId, token, device, "1", "es").metadata.SingleOrDefault
    End Function

    ''' <summary>Signs up a company and returns its user's mail, token, company id and user id.</summary>
    Public Shared Function newAccount() As String()
        Dim mail As String = unique("u") & "@ejemplo.com"
        Dim login As New IxneNix.API_GARRITO.login
        login.createCompany(unique("Empresa "), mail, "es", "clave")
        Dim token As String = login.requestToken(mail, "clave", device, "web", "es").value
        Dim company = New IxneNix.API_GARRITO.users().getCompaniesToWhichUserBelongs(token, device, "es").companies.Single
        Return {mail, token, company.companyId.ToString, New IxneNix.API_GARRITO.users().getUserByToken(token, device, "es").user.info.idUser.ToString}
    End Function

    Public Shared Function bytes(ByVal stream As Stream) As Byte()
        Using copy As New MemoryStream
            stream.CopyTo(copy)
            Return copy.ToArray
        End Using
    End Function

    <Fact>
    Sub LogsInAndChecksTheToken()
        Dim login As New IxneNix.API_GARRITO.login
        Assert.True(login.tokenIsValid(token, device, "es").success)
        Assert.False(login.tokenIsValid("otro", device, "es").success)
        Assert.False(login.requestToken(server.userMail, "mala", device, "web", "es").success)
    End Sub

    <Fact>
    Sub SignsUpACompany()
        Dim account = newAccount()
        Assert.True(New IxneNix.API_GARRITO.login().tokenIsValid(account(1), device, "es").success)
        Assert.False(New IxneNix.API_GARRITO.login().createCompany("Otra", account(0), "es", "x").success)
    End Sub

    <Fact>
    Sub RecoversAndChangesAPassword()
        Dim mail As String = newAccount()(0)
        Dim login As New IxneNix.API_GARRITO.login
        Assert.True(login.sendPasswordRecoveryMail(mail).success)
        Assert.Contains(server.sentMails, Function(m) m.Key = mail)
        Dim recovery = server.passwordRecoveries(mail)
        Assert.False(login.changeUserPassword(mail, recovery(0), "nueva", "falso").success)
        Assert.True(login.changeUserPassword(mail, recovery(0), "nueva", recovery(1)).success)
        Assert.True(login.requestToken(mail, "nueva", device, "web", "es").success)
        Assert.False(login.requestToken(mail, "clave", device, "web", "es").success)
    End Sub

    <Fact>
    Sub ReadsAndUpdatesTheUsers()
        Dim account = newAccount()
        Dim users As New IxneNix.API_GARRITO.users
        Assert.Equal(account(0), users.getUserByToken(account(1), device, "es").user.info.mail)
        Assert.True(users.updateUser(account(3), account(1), device, account(2), "Ana & Luis", "+34 600", "ani#1", "true", "true", "true", "true", "true", "es", "").success)
        Dim listed = users.getUsersFromCompany(account(1), device, account(2), "es", "false").users.Single
        Assert.Equal("Ana & Luis", listed.info.name)
        Assert.Equal("ani#1", listed.options.nickname)

        ' A key the client does not know, inside the reply's user, leaves the user's other keys read.
        Dim reply As New Dictionary(Of String, Object) From {{"user", New Dictionary(Of String, Object) From {
            {"desconocida", 1}, {"info", New Dictionary(Of String, Object) From {{"mail", account(0)}}}}}}
        Dim read As IxneNix.API_GARRITO.userResponse = IxneNix.http.deserializeDictionary(GetType(IxneNix.API_GARRITO.userResponse), reply)
        Assert.Equal(account(0), read.user.info.mail)
    End Sub

    <Fact>
    Sub ManagesContacts()
        Dim users As New IxneNix.API_GARRITO.users
        Dim mail As String = unique("c+") & "@ejemplo.com"
        Assert.True(users.addContactToUser("1", token, device, "1", "Carla", mail, "es").success)
        Assert.True(users.updateContactFromUser("1", token, device, "1", mail, "Carla & Luis", "2" & mail, "es").success)
        Assert.Equal("Carla & Luis", users.getContacts("1", token, device, "1", "es").contacts.Single(Function(c) c.email = "2" & mail).name)
        Assert.True(users.removeContactFromUser("1", token, device, "1", "2" & mail, "es").success)
        Assert.DoesNotContain(users.getContacts("1", token, device, "1", "es").contacts, Function(c) c.email = "2" & mail)
    End Sub

    <Fact>
    Sub ReadsTheUsersCompanies()
        Dim users As New IxneNix.API_GARRITO.users
        Assert.Equal("Empresa", users.getCompaniesToWhichUserBelongs(token, device, "es").companies.Single.name)
        Dim info = users.getCompanyInfo(token, device, "es", "1")
        Assert.Equal(1, info.company.administratorUserId)
        Assert.False(users.getCompanyInfo(token, device, "es", "999").success)
    End Sub

    <Fact>
    Sub SendsTestAndSignInMails()
        Dim users As New IxneNix.API_GARRITO.users
        Dim mail As String = unique("m") & "@ejemplo.com"
        Assert.True(users.sendTestMail(mail, token, device, "1", "es").success)
        Assert.True(users.sendUserSignInMail("2" & mail, token, device, "1", "es", "false").success)
        Assert.Contains(server.sentMails, Function(m) m.Key = mail AndAlso m.Value.Contains("prueba"))
        Assert.Contains(server.sentMails, Function(m) m.Key = "2" & mail AndAlso m.Value.StartsWith("Alta"))
    End Sub

    <Fact>
    Sub ManagesGroups()
        Dim groups As New IxneNix.API_GARRITO.groups
        Dim name As String = unique("I+D & ")
        Assert.True(groups.addGroupToCompany("1", token, device, "es", name, "Contabilidad").success)
        Dim group = groups.getGroupsFromCompany("1", token, device, "es").groups.Single(Function(g) g.name = name)
        name = unique("Cuentas & ")
        Assert.True(groups.updateGroup("1", group.idGroup.ToString, token, device, "es", name, "Cuentas", "1,2").success)
        group = groups.getGroupsFromCompany("1", token, device, "es").groups.Single(Function(g) g.name = name)
        Assert.Equal({1, 2}, group.memberIds)
        Assert.True(groups.removeGroup("1", group.idGroup.ToString, token, device, "es").success)
        Assert.DoesNotContain(groups.getGroupsFromCompany("1", token, device, "es").groups, Function(g) g.name = name)
    End Sub

    <Fact>
    Sub UploadsInChunksAndCommits()
        Dim data = pdf(1)
        Dim id As String = upload(token, unique("subido") & ".pdf", data)
        Assert.Equal(data, server.fileBytes(CInt(id)))
        Assert.False(New IxneNix.API_GARRITO.upload().commitChunkedUpload("ninguna", token, device, "1", "es", "x.pdf").success)
    End Sub

    <Fact>
    Sub DownloadsAFile()
        Dim id As String = newFile()
        Assert.Equal(server.fileBytes(CInt(id)), bytes(New IxneNix.API_GARRITO.download().downloadFile(id, token, device, "es")))
        Assert.Null(New IxneNix.API_GARRITO.download().downloadFile("0", token, device, "es"))
    End Sub

    <Fact>
    Sub DownloadsInBulkAndThroughAPublicLink()
        Dim first As String = newFile(), second As String = newFile()
        Dim download As New IxneNix.API_GARRITO.download
        Using archive As New Compression.ZipArchive(download.downloadBulk(token, device, first & "," & second, "es"))
            Assert.Equal({metadata(token, first).name, metadata(token, second).name}, archive.Entries.Select(Function(e) e.Name))
        End Using
        Dim link = New IxneNix.API_GARRITO.fileActions().addPublicLink(token, device, first, "", "", "Para ti", "1", "1", "es").value
        Assert.Equal(server.fileBytes(CInt(first)), bytes(download.downloadPublicFile(first, link.linkId, "", "x@ejemplo.com")))
        Assert.Null(download.downloadPublicFile(second, link.linkId, "", "x@ejemplo.com"))
        Using archive As New Compression.ZipArchive(download.downloadPublicBulk(first & "," & second, link.linkId, "", "x@ejemplo.com"))
            Assert.Equal(metadata(token, first).name, archive.Entries.Single.Name)
        End Using
    End Sub

    <Fact>
    Sub GivesADownloadURL()
        Dim id As String = newFile()
        Dim url As String = New IxneNix.API_GARRITO.download().getDownloadURL(id, token, device, "es").value
        Assert.Equal(server.fileBytes(CInt(id)), New Net.WebClient().DownloadData(url))
    End Sub

    <Fact>
    Sub GivesThumbnails()
        Dim sha As String = metadata(token, newFile()).SHA
        Dim thumbnail = New IxneNix.API_GARRITO.download().getSmallThumbnails("1", token, device, "es", sha & ",otro").thumbnails.Single
        Assert.Equal(sha, thumbnail.fileSha)
        Using image = Drawing.Image.FromStream(New MemoryStream(Convert.FromBase64String(thumbnail.base64thumbnail)))
            Assert.Equal(16, image.Width)
        End Using
    End Sub

    <Fact>
    Sub GivesTheFullPreviewPageByPage()
        Dim id As String = upload(token, unique("tres") & ".pdf", pdf(3))
        Dim actions As New IxneNix.API_GARRITO.fileActions
        Dim first = actions.getFullPreview(id, token, device, "es", "1", "0", "2").value
        Assert.Equal({"1.png", "2.png"}, first.fileNames)
        Assert.False(first.isFullyLoaded)
        Dim rest = actions.getFullPreview(id, token, device, "es", "1", "2", "2").value
        Assert.Equal({"3.png"}, rest.fileNames)
        Assert.True(rest.isFullyLoaded)
    End Sub

    <Fact>
    Sub ListsAndSearchesDocuments()
        Dim word As String = unique("informe")
        Dim id As String = upload(token, word & ".pdf", pdf(1))
        Dim metadata As New IxneNix.API_GARRITO.metadata
        Assert.Contains(metadata.getAllDocuments(token, device, "1", "1000", "0", "es").metadata, Function(f) f.fileId.ToString = id)
        Assert.Equal(id, metadata.search(token, device, "1", "10", "0", word, "", "", "es").metadata.Single.fileId.ToString)
        Assert.Contains(metadata.getUserDocuments(server.userMail, token, device, "1", "1000", "0", "es").metadata, Function(f) f.name = word & ".pdf")
    End Sub

    <Fact>
    Sub KeepsTheOldVersionsOfAFile()
        Dim name As String = unique("versionado") & ".pdf"
        Dim old As String = upload(token, name, pdf(1)), current As String = upload(token, name, pdf(2))
        Dim metadata As New IxneNix.API_GARRITO.metadata
        Assert.Equal(old, metadata.getOldVersionsOfFile(current, token, device, "1", "10", "0", "es").metadata.Single.fileId.ToString)
        Dim listed = metadata.getAllDocuments(token, device, "1", "1000", "0", "es").metadata
        Assert.Contains(listed, Function(f) f.fileId.ToString = current)
        Assert.DoesNotContain(listed, Function(f) f.fileId.ToString = old)
    End Sub

    <Fact>
    Sub TrashesAndRestoresAFile()
        Dim id As String = newFile()
        Dim actions As New IxneNix.API_GARRITO.fileActions, metadata As New IxneNix.API_GARRITO.metadata
        Assert.True(actions.removeFile(token, device, id, "es", "1").success)
        Assert.Contains(metadata.getAllDocumentsInTrash(token, device, "1", "1000", "0", "es").metadata, Function(f) f.fileId.ToString = id)
        Assert.Contains(metadata.getUserDocumentsInTrash(server.userMail, token, device, "1", "1000", "0", "es").metadata, Function(f) f.fileId.ToString = id)
        Assert.True(actions.restoreFile(token, device, id, "es").success)
        Assert.DoesNotContain(metadata.getAllDocumentsInTrash(token, device, "1", "1000", "0", "es").metadata, Function(f) f.fileId.ToString = id)
    End Sub

    <Fact>
    Sub DeletesAFileForGood()
        Dim id As String = newFile()
        Assert.True(New IxneNix.API_GARRITO.fileActions().removeFileDefinitive(token, device, id, "es", "1").success)
        Assert.Null(metadata(token, id))
        Assert.False(New IxneNix.API_GARRITO.fileActions().removeFileDefinitive(token, device, id, "es", "1").success)
    End Sub

    <Fact>
    Sub RenamesAFile()
        Dim id As String = newFile()
        Assert.True(New IxneNix.API_GARRITO.fileActions().renameSingleFile(id, token, device, "es", "contrato.pdf", "1").success)
        Assert.Equal("contrato.pdf", metadata(token, id).name)
    End Sub

    <Fact>
    Sub EncryptsAndDecryptsFiles()
        Dim id As String = newFile()
        Dim actions As New IxneNix.API_GARRITO.fileActions
        Dim encrypted = actions.encryptFiles(token, device, "es", id, "secreta", "true", "false", "1").metadata.Single
        Assert.Equal(metadata(token, id).name & ".crypt", encrypted.name)
        Assert.True(metadata(token, id).inTrash)
        Assert.False(actions.decryptFiles(token, device, "es", encrypted.fileId.ToString, "otra", "1").success)
        Dim decrypted = actions.decryptFiles(token, device, "es", encrypted.fileId.ToString, "secreta", "1").metadata.Single
        Assert.Equal(server.fileBytes(CInt(id)), server.fileBytes(decrypted.fileId))
    End Sub

    <Fact>
    Sub ChangesTheOwnerOfFiles()
        Dim id As String = newFile()
        Dim account = newAccount()
        Assert.True(New IxneNix.API_GARRITO.fileActions().changeFileOwner(token, device, "es", id, account(3), "1").success)
        Assert.Equal(account(0), metadata(token, id).ownerMail)
        Assert.False(New IxneNix.API_GARRITO.fileActions().changeFileOwner(token, device, "es", id, "0", "1").success)
    End Sub

    <Fact>
    Sub TagsAndUntagsFiles()
        Dim id As String = newFile()
        Dim actions As New IxneNix.API_GARRITO.fileActions
        Assert.Equal("rojo", actions.tagFiles(token, device, "es", id, "rojo,azul", "1").metadata.Single.tag1)
        Assert.True(actions.untagMultipleFiles(token, device, "es", id, "rojo", "1").success)
        Assert.Equal({"azul", ""}, {metadata(token, id).tag1, metadata(token, id).tag2})
        Assert.True(actions.removeAllTagsFromMultipleFiles(token, device, "es", id, "1").success)
        Assert.Equal("", metadata(token, id).tag1)

    End Sub

    <Fact>
    Sub ManagesCollections()
        Dim id As String = newFile()
        Dim collections As New IxneNix.API_GARRITO.collections
        Dim name As String = unique("col & ")
        Assert.True(collections.addCollection(token, device, "es", name, "1", "1", "").success)
        Dim collection = collections.getUserCollections("1", "1", token, device, "es", "1000", "0", "").value.Single(Function(c) c.name = name)
        Assert.True(collections.addFilesToCollection(collection.collectionId.ToString, token, device, "es", "1", "1", id).success)
        Assert.Equal(id, collections.getFilesFromCollection(collection.collectionId.ToString, "1", "1", token, device, "es", "10", "0").metadata.Single.fileId.ToString)
        Assert.True(collections.updateCollection(token, device, "es", collection.collectionId.ToString, name & "b").success)
        Assert.Single(collections.searchCollection("1", "1", token, device, "es", "10", "0", name & "b").value)
        Assert.True(collections.removeCollection(token, device, "es", collection.collectionId.ToString, "1", "1").success)
        Assert.DoesNotContain(collections.getUserCollectionsAndSmartCollections("1", "1", token, device, "es", "1000", "0", "").value, Function(c) c.name.StartsWith(name))
    End Sub

    <Fact>
    Sub ManagesSmartCollections()
        Dim collections As New IxneNix.API_GARRITO.collections
        Dim name As String = unique("smart")
        Dim conditions As String = "[{""criteriaType"":1,""criteriaValue"":""rojo"",""andOr"":0}]"
        Assert.True(collections.addSmartCollection(token, device, "es", name, "1", "1", conditions, "").success)
        Dim smart = collections.getUserSmartCollections("1", "1", token, device, "es", "1000", "0", "").value.Single(Function(c) c.name = name)
        Assert.Equal("rojo", smart.conditions.Single.criteriaValue)
        Assert.True(collections.updateSmartCollection(token, device, "es", smart.collectionId.ToString, name, conditions.Replace("rojo", "azul")).success)
        Assert.Equal("azul", collections.getUserSmartCollections("1", "1", token, device, "es", "1000", "0", "").value.Single(Function(c) c.name = name).conditions.Single.criteriaValue)
        Assert.True(collections.removeSmartCollection(token, device, "es", smart.collectionId.ToString, "1", "1").success)
        Assert.DoesNotContain(collections.getUserSmartCollections("1", "1", token, device, "es", "1000", "0", "").value, Function(c) c.name = name)
    End Sub

    <Fact>
    Sub SharesFilesThroughPasswordProtectedPublicLinks()
        Dim id As String = newFile()
        Dim actions As New IxneNix.API_GARRITO.fileActions
        Dim linkId As String = actions.addPublicLink(token, device, id, "clave", "", "Hola", "1", "1", "es").value.linkId
        Dim locked = actions.getPublicLink(linkId, "mala", "", "x@ejemplo.com").value
        Assert.True(locked.isPasswordProtected)
        Assert.False(locked.passwordOK)
        Assert.Empty(locked.files)
        Assert.Equal(id, actions.getPublicLink(linkId, "clave", "", "x@ejemplo.com").value.files.Single.fileId.ToString)
        Assert.True(actions.addAttemptToPublicLink(linkId, "2").success)
        Assert.Equal(2, New IxneNix.API_GARRITO.metadata().getCompanyPublicLinks("1", token, device, "1000", "0", "es").list.Single(Function(l) l.linkId = linkId).attempts)
        Assert.True(actions.sendPublicLinkByMail(linkId, token, device, "destino@ejemplo.com", "", "es").success)
        Assert.Contains(server.sentMails, Function(m) m.Key = "destino@ejemplo.com" AndAlso m.Value.Contains(linkId))
        Assert.True(actions.removePublicLinks(token, device, linkId, "es").success)
        Assert.False(actions.getPublicLink(linkId, "clave", "", "x@ejemplo.com").success)
    End Sub

    <Fact>
    Sub SetsAndRemovesFileAlerts()
        Dim id As String = newFile()
        Dim actions As New IxneNix.API_GARRITO.fileActions
        Dim mail As String = unique("a") & "@ejemplo.com"
        Assert.True(actions.setNotificationForFile(id, mail, token, device, "1", "es", Date.UtcNow.AddDays(3).ToString("s"), "Revisar").success)
        Dim alert = actions.getNotificationsForFile(id, mail, token, device, "1", "es").notification
        Assert.Equal({"Revisar", "3"}, {alert.message, alert.daysRemaining.ToString})
        Assert.Single(actions.getNotificationsForUser(mail, token, device, "1", "10", "0", "es").notifications)
        Assert.True(actions.removeNotificationForFile(id, mail, token, device, "1", "es").success)
        Assert.False(actions.getNotificationsForFile(id, mail, token, device, "1", "es").success)
    End Sub

    <Fact>
    Sub ManagesCustomLibrariesAndTheirRows()
        Dim actions As New IxneNix.API_GARRITO.fileActions
        Dim name As String = unique("clientes")
        Assert.True(actions.addLibraryItem(token, device, "1", name, "cliente", "3", "es", "false", "", "fields=" & Web.HttpUtility.UrlEncode("[{""name"":""NIF"",""type"":""text"",""isKey"":true}]")).success)
        Dim library = actions.getLibraryItems(token, device, "1", "es").value.Single(Function(l) l.name = name)
        Assert.Equal("NIF", library.fields.Single.name)
        Dim libraryId As String = library.libraryItemId.ToString
        Dim columns = Function(nif As String) "columns=" & Web.HttpUtility.UrlEncode("[{""name"":""NIF"",""value"":""" & nif & """}]")
        Assert.True(actions.addLibraryItemRow(token, device, "1", libraryId, "es", columns("111A")).success)
        Assert.True(actions.addLibraryItemRow(token, device, "1", libraryId, "es", columns("222B")).success)
        Dim row = actions.searchLibraryItemRow(token, device, "1", libraryId, "10", "0", "es", columns("222")).rows.Single
        Assert.True(actions.editLibraryItemRow(token, device, "1", libraryId, row.rowId.ToString, "es", columns("333C")).success)
        Assert.True(actions.addFileToLibraryItemRow("1", libraryId, row.rowId.ToString, token, device, newFile(), "es").success)
        Dim edited = actions.getLibraryItemRows(libraryId, token, device, "1", "10", "0", "es").rows.Single(Function(r) r.rowId = row.rowId)
        Assert.Equal("333C", edited.columns.Single.value)
        Assert.Single(edited.files)
        Assert.True(actions.removeLibraryItemRow(token, device, "1", libraryId, row.rowId.ToString, "es").success)
        Assert.Single(actions.getLibraryItemRows(libraryId, token, device, "1", "10", "0", "es").rows)
        Assert.True(actions.removeLibraryItem(libraryId, token, device, "1", "es").success)
        Assert.DoesNotContain(actions.getLibraryItems(token, device, "1", "es").value, Function(l) l.name = name)
    End Sub

    <Fact>
    Sub SetsFilePermissionsForUsersAndGroups()
        Dim id As String = newFile()
        Dim permissions As New IxneNix.API_GARRITO.filePermissions
        Assert.True(permissions.addOrUpdatePermissionToUser("1", "2", token, device, id, "true", "false", "true", "es").success)
        Assert.True(permissions.addOrUpdatePermissionToGroup("1", "7", token, device, id, "true", "true", "false", "es").success)
        Dim forUser = permissions.getUsersPermissionsForFile("1", id, token, device, "es").userPermissions.Single
        Assert.Equal({2, 1, 0, 1}, {forUser.userId, CInt(forUser.permissions.canView) * -1, CInt(forUser.permissions.canModify) * -1, CInt(forUser.permissions.canDelete) * -1})
        Assert.True(permissions.getGroupsPermissionsForFile("1", id, token, device, "es").userPermissions.Single.permissions.canModify)
        Assert.True(permissions.removePermissionFromAllUsers("1", token, device, id, "es").success)
        Assert.True(permissions.removePermissionFromAllGroups("1", token, device, id, "es").success)
        Assert.Empty(permissions.getUsersPermissionsForFile("1", id, token, device, "es").userPermissions)
        Assert.Empty(permissions.getGroupsPermissionsForFile("1", id, token, device, "es").userPermissions)
    End Sub

    <Fact>
    Sub SetsDefaultPermissions()
        Dim account = newAccount()
        Dim permissions As New IxneNix.API_GARRITO.filePermissions
        Assert.True(permissions.addOrUpdateDefaultPermissionToUser(account(2), "2,3", account(3), account(1), device, "true,true", "false,true", "false,false", "es").success)
        Assert.True(permissions.addOrUpdateDefaultPermissionToGroup(account(2), "5", account(3), account(1), device, "true", "false", "false", "es").success)
        Dim defaults = permissions.getDefaultUsersPermissions(account(2), account(3), account(1), device, "es").defaultPermissions
        Assert.Equal({False, True}, defaults.OrderBy(Function(p) p.userId).Select(Function(p) p.permissions.canModify))
        Assert.Equal(5, permissions.getDefaultGroupsPermissions(account(2), account(3), account(1), device, "es").defaultPermissions.Single.groupId)
        Assert.True(permissions.removeDefaultPermissionFromAllUsers(account(2), account(3), account(1), device, "es").success)
        Assert.True(permissions.removeDefaultPermissionFromAllGroups(account(2), account(3), account(1), device, "es").success)
        Assert.Empty(permissions.getDefaultUsersPermissions(account(2), account(3), account(1), device, "es").defaultPermissions)
        Assert.Empty(permissions.getDefaultGroupsPermissions(account(2), account(3), account(1), device, "es").defaultPermissions)
    End Sub

    <Fact>
    Sub SendsAChatMessage()
        Dim other As String = newAccount()(3)
        Dim sent = New IxneNix.API_GARRITO.chat().sendMessageToUsers("1", other, "1", token, device, "es", "", "Hola & adiós #1").message
        Assert.Equal({"Hola & adiós #1", other}, {sent.message, sent.toUserId.ToString})
    End Sub

    <Fact>
    Sub ListsChatConversations()
        Dim other = newAccount()
        Call New IxneNix.API_GARRITO.chat().sendMessageToUsers("1", other(3), "1", token, device, "es", "", "Hola")
        Dim conversation = New IxneNix.API_GARRITO.chat().getConversations(other(3), "1", token, device, "es").conversations.Single
        Assert.Equal(server.userMail, conversation.recipientUserInfo.mail)
    End Sub

    <Fact>
    Sub ReadsTheMessagesOfAConversation()
        Dim other As String = newAccount()(3)
        Dim chat As New IxneNix.API_GARRITO.chat
        chat.sendMessageToUsers("1", other, "1", token, device, "es", "", "Hola")
        chat.sendMessageToUsers(other, "1", "1", token, device, "es", "", "Adiós")
        Dim messages = chat.getMessagesFromConversation("1", other, "1", token, device, "es", "0", "10").messages
        Assert.Equal({"Adiós", "Hola"}, messages.Select(Function(m) m.message))
    End Sub

    <Fact>
    Sub NotifiesNewChatMessagesOnce()
        Dim other As String = newAccount()(3)
        Dim chat As New IxneNix.API_GARRITO.chat
        chat.sendMessageToUsers("1", other, "1", token, device, "es", "", "Hola")
        Dim notified = CType(chat.BeginWaitNotification(other, "1", token, device, "es", "", "")("messages"), Object())
        Assert.Equal("Hola", CType(notified.Single, Dictionary(Of String, Object))("message"))
        Assert.Empty(CType(chat.BeginWaitNotificationFast(other, "1", token, device, "es", "", "")("messages"), Object()))
    End Sub

    <Fact>
    Sub StoresThePlatformPreferences()
        Dim preferences As New IxneNix.API_GARRITO.platformpreferences
        Assert.True(preferences.updatePreferences(server.secret, "es", "#336699", "http://127.0.0.1/login", "http://127.0.0.1/api", "app", "smtp.ejemplo.com", "u", "p", "true", "true", "3", "PM", "clave").success)
        Dim stored = preferences.getPreferences(server.secret, "1", "es").preferences
        Assert.Equal({"#336699", "smtp.ejemplo.com", "PM"}, {stored.keyColorHex, stored.mailConfig.hostName, stored.update.updateMeridiem})
        Assert.False(preferences.getPreferences("otro", "1", "es").success)
    End Sub

    <Fact>
    Sub AnswersThePrivateCalls()
        Dim privateCalls As New IxneNix.API_GARRITO.pprivate
        Assert.Equal(settingsCS.md5Class.GetMd5Hash(server.userPassword), privateCalls.getMD5passwordOfOldCalnedexUser(server.userMail, server.secret, "es").value)
        Assert.Equal(1, privateCalls.getCalnedexUser(server.userMail, server.secret, "es").user.info.idUser)
        Assert.False(privateCalls.getCalnedexUser(server.userMail, "otro", "es").success)
        Dim word As String = unique("ficha")
        upload(token, word & ".pdf", pdf(1))
        Assert.Equal(word & ".pdf", privateCalls.getInfoFromImagatzem(token, device, "1", "2", "3", word).items.Single.name)
    End Sub

End Class
