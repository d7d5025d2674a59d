Imports System.Web
Imports System.IO.Compression

''' <summary>
''' The stand-in's document server: accounts, companies, files and what hangs from them, kept in
''' memory. It answers the routes of the project's document-server clients (IxneNix.API_GARRITO and
''' Model.API), sending only keys that their reply classes hold.
''' </summary>
Partial Public Class ApiServer

    Public Class account
        Public Property idUser As Integer
        Public Property mail As String
        Public Property name As String
        Public Property password As String
        Public Property companyId As Integer = 1
        Public Property nickname As String = ""
    End Class

    ''' <summary>Rows of plain values by kind: contacts, groups, collections, links, alerts...</summary>
    Private ReadOnly tables As New Dictionary(Of String, List(Of Dictionary(Of String, Object)))
    Private ReadOnly accounts As New List(Of account)
    Private ReadOnly tokenUsers As New Dictionary(Of String, String)
    Public ReadOnly Property companies As New Dictionary(Of Integer, String) From {{1, "Empresa"}}
    Public ReadOnly Property fileBytes As New Dictionary(Of Integer, Byte())
    ''' <summary>Mails the server sent, as recipient and subject.</summary>
    Public ReadOnly Property sentMails As New List(Of KeyValuePair(Of String, String))
    ''' <summary>What a password recovery mail carries, by recipient: its date and validation hash.</summary>
    Public ReadOnly Property passwordRecoveries As New Dictionary(Of String, String())
    ''' <summary>The platform's secret, which its private calls and preferences ask for.</summary>
    Public Property secret As String = Guid.NewGuid.ToString("N")
    Private ReadOnly preferences As New Dictionary(Of String, String)
    ''' <summary>Files that a newer version of the same name replaced.</summary>
    Private ReadOnly superseded As New HashSet(Of Integer)

    Private Function table(ByVal name As String) As List(Of Dictionary(Of String, Object))
        If Not tables.ContainsKey(name) Then tables(name) = New List(Of Dictionary(Of String, Object))
        Return tables(name)
    End Function

    Private Function addRow(ByVal name As String, ByVal idKey As String, ByVal row As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        row(idKey) = If(table(name).Count = 0, 1, table(name).Max(Function(r) CInt(r(idKey))) + 1)
        table(name).Add(row)
        Return row
    End Function

    ''' <summary>The user's account; the first one is the server's own user.</summary>
    Public Function accountOf(ByVal mail As String) As account
        If accounts.Count = 0 Then accounts.Add(New account With {.idUser = 1, .mail = userMail, .name = userMail, .password = userPassword})
        Return accounts.Find(Function(a) a.mail = mail)
    End Function

    Private Function accountById(ByVal id As String) As account
        accountOf(userMail)
        Return accounts.Find(Function(a) a.idUser.ToString = id)
    End Function

    Private Function tokenAccount(ByVal token As String) As account
        Return accountOf(If(token IsNot Nothing AndAlso tokenUsers.ContainsKey(token), tokenUsers(token), userMail))
    End Function

    Private Function newToken(ByVal mail As String) As String
        Dim token As String = Guid.NewGuid.ToString
        validTokens.Add(token)
        tokenUsers(token) = mail
        Return token
    End Function

    Private Function userWithOptions(ByVal a As account) As Object
        Return New With {.info = New With {a.idUser, a.mail, a.name}, .options = New With {a.nickname}}
    End Function

    Private Function reply(ByVal key As String, ByVal value As Object) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{key, value}, {"success", True}, {"errorMessage", ""}}
    End Function

    Private Function ids(ByVal commaSeparated As String) As List(Of Integer)
        Return (If(commaSeparated, "")).Split(","c).Where(Function(s) IsNumeric(s)).Select(Function(s) CInt(s)).ToList
    End Function

    Private Function filesIn(ByVal commaSeparated As String) As List(Of Model.API.gdFileInfo)
        Dim wanted = ids(commaSeparated)
        Return wanted.Select(Function(id) files.Find(Function(f) f.fileId = id)).Where(Function(f) f IsNot Nothing).ToList

    End Function

    Private Function page(Of T)(ByVal items As IEnumerable(Of T), ByVal query As Specialized.NameValueCollection) As List(Of T)
        Dim count As Integer = CInt(Val(If(query("numberOfResults"), query("numrows"))))
        Return items.Skip(CInt(Val(query("offset")))).Take(If(count = 0, Integer.MaxValue, count)).ToList
    End Function

    Private Function addFile(ByVal name As String, ByVal companyId As Integer, ByVal owner As String, ByVal bytes As Byte()) As Model.API.gdFileInfo
        Dim previous = files.FirstOrDefault(Function(f) f.name = name AndAlso f.fromCompanyId = companyId AndAlso Not f.inTrash)
        Dim file As New Model.API.gdFileInfo With {.fileId = If(files.Count = 0, 1, files.Max(Function(f) f.fileId) + 1), .fromCompanyId = companyId, .ownerMail = owner, .name = name, .dateAdded = Now, .sizeInBytes = bytes.Length, .SHA = settingsCS.md5Class.GetMd5Hash(Convert.ToBase64String(bytes)), .exists = True}
        If previous IsNot Nothing Then
            previous.hasVersions = True
            superseded.Add(previous.fileId)
            file.versionOfFileId = If(previous.versionOfFileId = 0, previous.fileId, previous.versionOfFileId)
        End If
        files.Insert(0, file)
        fileBytes(file.fileId) = bytes
        Return file
    End Function

    ''' <summary>The files zipped, each under its name.</summary>
    Private Function zip(ByVal chosen As List(Of Model.API.gdFileInfo)) As Byte()
        Using output As New MemoryStream
            Using archive As New ZipArchive(output, ZipArchiveMode.Create, True)
                For Each f In chosen
                    Using entry = archive.CreateEntry(f.name).Open()
                        entry.Write(fileBytes(f.fileId), 0, fileBytes(f.fileId).Length)
                    End Using
                Next
            End Using
            Return output.ToArray
        End Using
    End Function

    ''' <summary>AES-256 under the SHA-256 of the password, with a random IV in front.</summary>
    Private Function crypt(ByVal data As Byte(), ByVal password As String, ByVal encrypt As Boolean) As Byte()
        Using aes = System.Security.Cryptography.Aes.Create()
            aes.Key = System.Security.Cryptography.SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(password))
            If encrypt Then
                Using transform = aes.CreateEncryptor()
                    Return aes.IV.Concat(transform.TransformFinalBlock(data, 0, data.Length)).ToArray
                End Using
            End If
            aes.IV = data.Take(16).ToArray
            Using transform = aes.CreateDecryptor()
                Return transform.TransformFinalBlock(data, 16, data.Length - 16)
            End Using
        End Using
    End Function

    Private Function thumbnails(ByVal shas As String) As Object
        Dim wanted = (If(shas, "")).Split(","c)
        Return reply("thumbnails", files.Where(Function(f) wanted.Contains(f.SHA)).Select(Function(f) New With {.fileSha = f.SHA, .base64thumbnail = Convert.ToBase64String(thumbnail(fileBytes(f.fileId)))}).ToList)
    End Function

    ''' <summary>A small PNG whose grey is the file's mean byte value.</summary>
    Private Function thumbnail(ByVal data As Byte()) As Byte()
        Dim grey As Integer = If(data.Length = 0, 255, CInt(data.Average(Function(b) CInt(b))))
        Using image As New Drawing.Bitmap(16, 16), output As New MemoryStream
            Using g = Drawing.Graphics.FromImage(image)
                g.Clear(Drawing.Color.FromArgb(grey, grey, grey))
            End Using
            image.Save(output, Drawing.Imaging.ImageFormat.Png)
            Return output.ToArray
        End Using
    End Function

    Private Function sendMail(ByVal recipient As String, ByVal subject As String) As Object
        sentMails.Add(New KeyValuePair(Of String, String)(recipient, subject))
        Return ok()
    End Function

    Private Function permission(ByVal query As Specialized.NameValueCollection, ByVal suffix As String, ByVal index As Integer) As Object
        Dim flag = Function(name As String) {"true", "1"}.Contains((If((If(query(name & suffix), "")).Split(","c).ElementAtOrDefault(index), "")).ToLower)
        Return New Dictionary(Of String, Object) From {{"canView", flag("canView")}, {"canModify", flag("canModify")}, {"canDelete", flag("canDelete")}}
    End Function

    ''' <summary>The value posted as name=value, URL-encoded JSON.</summary>
    Private Function postedValue(ByVal posted As String) As Object
        Return json.DeserializeObject(HttpUtility.UrlDecode(posted.Substring(posted.IndexOf("=") + 1)))
    End Function

    ''' <summary>The document server's routes, below garrito/, split at each "/".</summary>
    Private Function documentServer(ByVal path As String(), ByVal query As Specialized.NameValueCollection, ByVal posted As String) As Object
        Dim route As String = path(0) & "/" & path(1)
        Dim at = Function(i As Integer) If(i < path.Length, HttpUtility.UrlDecode(path(i)), "")
        Dim me_ As account = tokenAccount(query("token"))
        Dim companyId As Integer = CInt(Val(If(query("companyId"), If(query("fromCompanyId"), me_.companyId.ToString))))
        Select Case route
            Case "login/request"
                Dim a = accountOf(query("mail"))
                If a Is Nothing OrElse a.password <> query("password") Then Return fail("Usuario o contraseña incorrectos")
                Return reply("value", newToken(a.mail))
            Case "login/token"
                Return If(validTokens.Contains(query("token")), ok(), fail("Token no válido"))
            Case "login/companies"
                If accountOf(query("mail")) IsNot Nothing Then Return fail("El usuario ya existe")
                Dim id As Integer = companies.Keys.Max + 1
                companies(id) = query("name")
                accounts.Add(New account With {.idUser = accounts.Max(Function(a) a.idUser) + 1, .mail = query("mail"), .name = query("mail"), .password = query("userPassword"), .companyId = id})
                Return ok()
            Case "login/sendPasswordRecoveryMail"
                If accountOf(query("mail")) Is Nothing Then Return fail("Usuario desconocido")
                passwordRecoveries(query("mail")) = {DateTime.UtcNow.ToString("yyyyMMddHHmmss"), Guid.NewGuid.ToString("N")}
                Return sendMail(query("mail"), "Recuperar contraseña")
            Case "login/changeUserPassword"
                Dim recovery As String() = Nothing
                If Not passwordRecoveries.TryGetValue(query("mail"), recovery) OrElse recovery(1) <> query("validationhash") OrElse (query("gendate") IsNot Nothing AndAlso recovery(0) <> query("gendate")) Then Return fail("Enlace no válido")
                accountOf(query("mail")).password = query("userPassword")
                passwordRecoveries.Remove(query("mail"))
                Return ok()
            Case "platformpreferences/general", "platformpreferences/get"
                If query("secret") <> secret Then Return fail("Secreto no válido")
                If path(1) = "general" Then
                    For Each key As String In query.AllKeys
                        preferences(key) = query(key)
                    Next
                    Return ok()
                End If
                Dim p = Function(key As String) If(preferences.ContainsKey(key), preferences(key), "")
                Return reply("preferences", New With {.keyColorHex = p("keyColor"), .ID_APIUrl = p("apiUrl"), .ID_FormUrl = p("apiLoginPageUrl"), .ID_ApplicationCode = p("apiAppCode"), .mailConfig = New With {.hostName = p("SMTPHost"), .userName = p("SMTPUser"), .password = p("SMTPPassword"), .SSL = p("SMTPSSL") = "true"}, .update = New With {.automaticUpdateEnabled = p("autoUpdate") = "true", .updateHour = CInt(Val(p("updateHour"))), .updateMeridiem = p("updateMeridiem")}})
            Case "pprivate/oldMd5", "pprivate/getCalnedexUser"
                If query("secret") <> secret Then Return fail("Secreto no válido")
                Dim a = accountOf(at(2))
                If a Is Nothing Then Return fail("Usuario desconocido")
                Return If(path(1) = "oldMd5", reply("value", settingsCS.md5Class.GetMd5Hash(a.password)), reply("user", userWithOptions(a)))
            Case "download/publicFiles", "download/publicBulk", "fileActions/publicLink"
                If path.Length > 2 AndAlso path(2) = "update" Then
                    Dim link = table("links").Find(Function(l) CStr(l("linkId")) = at(3))
                    If link Is Nothing Then Return fail("Enlace no válido")
                    link("attempts") = CInt(Val(query("attempts")))
                    Return ok()
                End If
                If path(1) <> "publicLink" OrElse (path.Length > 2 AndAlso path(2) <> "" AndAlso path(2) <> "send") Then
                    Dim link = table("links").Find(Function(l) CStr(l("linkId")) = If(query("linkId"), at(2)))
                    If link Is Nothing Then Return fail("Enlace no válido")
                    Dim linked = files.Where(Function(f) CType(link("fileIds"), List(Of Integer)).Contains(f.fileId)).ToList
                    If path(1) = "publicFiles" Then Return If(linked.Any(Function(f) f.fileId.ToString = at(2)), fileBytes(CInt(at(2))), Nothing)
                    If path(1) = "publicBulk" Then Return zip(linked.Where(Function(f) ids(query("fileIdsSeparatedByComma")).Contains(f.fileId)).ToList)
                    Dim passwordOK As Boolean = CStr(link("password")) = "" OrElse CStr(link("password")) = query("password")
                    Return reply("value", New With {.linkId = link("linkId"), .fileIds = If(passwordOK, link("fileIds"), New List(Of Integer)), .files = If(passwordOK, linked, New List(Of Model.API.gdFileInfo)), .isPasswordProtected = CStr(link("password")) <> "", passwordOK, .message = link("message"), .attempts = link("attempts"), .enabled = True, .senderName = accountById(CStr(link("fromUserId"))).name})
                End If
        End Select
        If path(0) = "users" AndAlso path(1) = "token" Then
            If Not validTokens.Contains(at(2)) Then Return fail("Token no válido")
            Return reply("user", userWithOptions(tokenAccount(at(2))))
        End If
        If Not validTokens.Contains(query("token")) Then Return fail("Token no válido")

        Select Case route
            Case "users/all"
                Return reply("users", accounts.Where(Function(a) a.companyId = companyId).Select(Function(a) userWithOptions(a)).ToList)
            Case "users/id"
                Dim a = accountById(at(2))
                If a Is Nothing Then Return fail("Usuario desconocido")
                If query("name") IsNot Nothing Then a.name = query("name")
                If query("nickname") IsNot Nothing Then a.nickname = query("nickname")
                Return If(query("name") Is Nothing, CObj(reply("user", userWithOptions(a))), ok())
            Case "users/contacts"
                Dim owner As Integer = CInt(Val(at(If(path.Length > 3 AndAlso Not IsNumeric(path(2)), 3, 2))))
                Dim mine = table("contacts").Where(Function(c) CInt(c("fromUserId")) = owner).ToList
                Select Case at(2)
                    Case "new"
                        addRow("contacts", "contactId", New Dictionary(Of String, Object) From {{"name", query("name")}, {"email", query("mail")}, {"fromUserId", owner}, {"fromCompanyId", companyId}})
                    Case "update"
                        Dim contact = mine.Find(Function(c) CStr(c("email")) = query("oldmail"))
                        If contact Is Nothing Then Return fail("Contacto desconocido")
                        contact("name") = query("name")
                        contact("email") = query("mail")
                    Case "remove"
                        If table("contacts").RemoveAll(Function(c) mine.Contains(c) AndAlso CStr(c("email")) = query("mail")) = 0 Then Return fail("Contacto desconocido")
                    Case Else
                        Return reply("contacts", mine)
                End Select
                Return ok()
            Case "users/userCompanies"
                Return reply("companies", companies.Where(Function(c) accounts.Exists(Function(a) a.companyId = c.Key AndAlso a.mail = me_.mail)).Select(Function(c) New With {.companyId = c.Key, .name = c.Value}).ToList)
            Case "users/companyInfo"
                If Not companies.ContainsKey(companyId) Then Return fail("Empresa desconocida")
                Return reply("company", New With {.companyId = companyId, .name = companies(companyId), .administratorUserId = accounts.First(Function(a) a.companyId = companyId).idUser})

            Case "users/users"
                If at(2) = "testMail" Then Return sendMail(at(3), "Correo de prueba de " & companies(companyId))
                Return sendMail(at(3), "Alta en " & companies(companyId))
            Case "groups/" & path(1)
                If path.Length < 3 OrElse path(2) = "" Then Return reply("groups", table("groups").Where(Function(g) CInt(g("fromCompanyId")) = CInt(path(1))).ToList)
                If path(2) = "add" Then
                    addRow("groups", "idGroup", New Dictionary(Of String, Object) From {{"fromCompanyId", CInt(path(1))}, {"name", query("name")}, {"description", query("description")}, {"memberIds", New List(Of Integer)}})
                    Return ok()
                End If
                Dim group = table("groups").Find(Function(g) g("idGroup").ToString = at(3))
                If group Is Nothing Then Return fail("Grupo desconocido")
                If path(2) = "remove" Then table("groups").Remove(group) : Return ok()
                group("name") = query("name")
                group("description") = query("description")
                group("memberIds") = ids(query("memberIdsSeparatedByComma"))
                Return ok()
            Case "upload/chunkUpload"
                Return chunk(query("upload_id"), posted)
            Case "upload/commitChunkedUpload", "upload/commitChunkedUpload2"
                If Not uploads.ContainsKey(If(query("upload_id"), "")) Then Return fail("Subida desconocida")
                Dim file = addFile(query("file_name"), companyId, me_.mail, uploads(query("upload_id")).ToArray)
                uploads.Remove(query("upload_id"))
                Return If(path(1).EndsWith("2"), CObj(reply("value", file.fileId)), ok())
            Case "download/files"
                Return If(fileBytes.ContainsKey(CInt(Val(at(2)))), fileBytes(CInt(Val(at(2)))), Nothing)
            Case "download/bulk"
                Return zip(filesIn(query("fileIdsSeparatedByComma")))
            Case "download/getURL"
                If Not fileBytes.ContainsKey(CInt(Val(at(2)))) Then Return fail("Archivo desconocido")
                Return reply("value", documentServerBaseURL & "download/files/" & at(2) & "/?token=" & query("token"))
            Case "download/small_thumbnails", "download/big_thumbnails"
                Return thumbnails(query("shaCommaSeparated"))
            Case "metadata/all", "metadata/alltrash", "metadata/user", "metadata/trash"
                Dim trash As Boolean = path(1).Contains("trash")
                Dim owner As String = If(path(1) = "user", at(2), If(path(1) = "trash", at(3), Nothing))
                Return reply("metadata", page(files.Where(Function(f) f.fromCompanyId = companyId AndAlso f.inTrash = trash AndAlso Not superseded.Contains(f.fileId) AndAlso (owner Is Nothing OrElse f.ownerMail = owner)), query))
            Case "metadata/search"
                Dim words = (If(query("searchWordsSeparatedByComma"), "")).ToLower.Split(","c).Where(Function(w) w <> "")
                Return reply("metadata", page(files.Where(Function(f) f.fromCompanyId = companyId AndAlso Not f.inTrash AndAlso words.All(Function(w) (f.name & "," & String.Join(",", Enumerable.Range(1, 15).Select(Function(i) CStr(CallByName(f, "tag" & i, CallType.Get))))).ToLower.Contains(w))), query))
            Case "metadata/versions"
                Dim chosen = filesIn(at(2))
                If chosen.Count = 0 Then Return fail("Archivo desconocido")
                Dim root As Integer = If(chosen(0).versionOfFileId = 0, chosen(0).fileId, chosen(0).versionOfFileId)
                Return reply("metadata", page(files.Where(Function(f) f IsNot chosen(0) AndAlso (f.fileId = root OrElse f.versionOfFileId = root)), query))
            Case "metadata/specific"
                Return reply("metadata", filesIn(at(2)))
            Case "metadata/publicLinks"
                Return reply("list", page(table("links").Where(Function(l) CInt(l("fromCompanyId")) = CInt(at(2))), query))
            Case "fileActions/removeFile", "fileActions/restoreFile", "fileActions/removeFileDefinitive"
                Dim chosen = filesIn(query("fileIdsSeparatedByComma"))
                If chosen.Count = 0 Then Return fail("Archivo desconocido")
                For Each f In chosen
                    f.inTrash = path(1) = "removeFile"
                    f.dateDeleted = If(f.inTrash, Now, Date.MinValue)
                    If path(1) = "removeFileDefinitive" Then files.Remove(f) : fileBytes.Remove(f.fileId)
                Next
                Return ok()
            Case "fileActions/rename"
                Dim chosen = filesIn(at(2))
                If chosen.Count = 0 Then Return fail("Archivo desconocido")
                chosen(0).name = query("newFileName")
                Return ok()
            Case "fileActions/encryptFiles", "fileActions/decryptFiles"
                Dim made As New List(Of Model.API.gdFileInfo)
                For Each f In filesIn(query("fileIdsSeparatedByComma"))
                    Dim data As Byte()
                    Try
                        data = crypt(fileBytes(f.fileId), query("password"), path(1) = "encryptFiles")
                    Catch ex As System.Security.Cryptography.CryptographicException
                        Return fail("Contraseña incorrecta")
                    End Try
                    made.Add(addFile(If(path(1) = "encryptFiles", f.name & ".crypt", f.name.Replace(".crypt", "")), f.fromCompanyId, me_.mail, data))
                    If query("deleteOriginal") = "true" Then f.inTrash = True
                Next
                Return reply("metadata", made)
            Case "fileActions/changeFileOwner"
                Dim owner = accountById(query("newOwnerId"))
                If owner Is Nothing Then Return fail("Usuario desconocido")
                filesIn(query("fileIdsSeparatedByComma")).ForEach(Sub(f) f.ownerMail = owner.mail)
                Return ok()
            Case "fileActions/tagFiles", "fileActions/untagMultipleFiles", "fileActions/removeAllTagsFromMultipleFiles"
                Dim tagged = filesIn(query("fileIdsSeparatedByComma"))
                Dim given = (If(query("tagsSeparatedByComma"), "")).Split(","c).Where(Function(t) t <> "").ToList
                For Each f In tagged
                    Dim tags = Enumerable.Range(1, 15).Select(Function(i) CStr(CallByName(f, "tag" & i, CallType.Get))).Where(Function(t) Not String.IsNullOrEmpty(t)).ToList
                    tags = If(path(1) = "tagFiles", given, If(path(1) = "untagMultipleFiles", tags.Except(given).ToList, New List(Of String)))
                    For i As Integer = 1 To 15
                        CallByName(f, "tag" & i.ToString, CallType.Set, If(i <= tags.Count, tags(i - 1), Nothing))
                    Next
                Next
                Return If(path(1) = "tagFiles", CObj(reply("metadata", tagged)), ok())
            Case "fileActions/publicLink"
                If path.Length > 2 AndAlso path(2) = "send" Then
                    For Each recipient In (query("toMailsSeparatedByComma") & "," & query("CcoMailsSeparatedByComma")).Split(","c).Where(Function(m) m <> "")
                        sendMail(recipient, "Enlace " & at(3))
                    Next
                    Return ok()
                End If
                If filesIn(query("fileIdsSeparatedByComma")).Count = 0 Then Return fail("Archivo desconocido")
                Dim added As New Dictionary(Of String, Object) From {{"linkId", Guid.NewGuid.ToString("N")}, {"fileIds", ids(query("fileIdsSeparatedByComma"))}, {"password", If(query("password"), "")}, {"message", query("message")}, {"fromUserId", CInt(Val(query("fromUserId")))}, {"fromCompanyId", CInt(Val(query("fromCompanyId")))}, {"attempts", 0}, {"creationDate", Now}}
                table("links").Add(added)
                Return reply("value", without(added, "password"))
            Case "fileActions/removeLinks"
                Dim wanted = (If(query("linkIdsSeparatedByComma"), "")).Split(","c)
                Return If(table("links").RemoveAll(Function(l) wanted.Contains(CStr(l("linkId")))) = 0, fail("Enlace no válido"), ok())
            Case "fileActions/setNotificationForFile", "fileActions/removeNotificationForFile"
                Dim chosen = filesIn(at(2))
                table("alerts").RemoveAll(Function(a) chosen.Exists(Function(f) f.fileId = CInt(a("fromFileId"))) AndAlso CStr(a("forUserMail")) = at(3))
                If path(1).StartsWith("remove") Then Return ok()
                For Each f In chosen
                    Dim whenDue As Date = Date.Parse(query("notificationDateInUTC"), System.Globalization.CultureInfo.InvariantCulture)
                    table("alerts").Add(New Dictionary(Of String, Object) From {{"fromFileId", f.fileId}, {"fromCompanyId", f.fromCompanyId}, {"forUserMail", at(3)}, {"notificationDate", whenDue}, {"message", query("message")}, {"daysRemaining", CInt(Math.Ceiling((whenDue - Date.UtcNow).TotalDays))}, {"fileName", f.name}})
                Next
                Return ok()
            Case "fileActions/fileNotifications"
                Dim alert = table("alerts").Find(Function(a) a("fromFileId").ToString = at(2) AndAlso CStr(a("forUserMail")) = at(3))
                Return If(alert Is Nothing, fail("Sin alertas"), reply("notification", alert))
            Case "fileActions/userFileNotifications", "fileActions/companyFileNotifications"
                Return reply("notifications", page(table("alerts").Where(Function(a) CInt(a("fromCompanyId")) = companyId AndAlso (path(1).StartsWith("company") OrElse CStr(a("forUserMail")) = at(2))), query))
            Case "fileActions/documentTypes"
                Select Case at(2)
                    Case "add"
                        addRow("documentTypes", "id", New Dictionary(Of String, Object) From {{"fromCompanyId", companyId}, {"name", query("name")}, {"fieldsArrayJSON", query("fieldsArrayJSON")}})
                    Case "remove"
                        If table("documentTypes").RemoveAll(Function(d) d("id").ToString = at(3)) = 0 Then Return fail("Tipo desconocido")
                    Case "tag"
                        Dim type = table("documentTypes").Find(Function(d) d("id").ToString = query("documentTypeId"))
                        If type Is Nothing OrElse filesIn(query("documentId")).Count = 0 Then Return fail("Tipo o archivo desconocido")
                        table("typedFiles").RemoveAll(Function(t) CStr(t("fileId")) = query("documentId"))
                        table("typedFiles").Add(New Dictionary(Of String, Object) From {{"fileId", query("documentId")}, {"type", type}, {"values", json.DeserializeObject(If(query("nameValuePairJSON"), "[]"))}})

                    Case "get"
                        Dim typed = table("typedFiles").Find(Function(t) CStr(t("fileId")) = at(3))
                        If typed Is Nothing Then Return fail("El archivo no tiene tipo")
                        Dim answer = reply("docType", typed("type"))
                        answer("values") = typed("values")
                        Return answer
                    Case Else
                        Return reply("value", table("documentTypes").Where(Function(d) CInt(d("fromCompanyId")) = companyId).ToList)
                End Select
                Return ok()
            Case "fileActions/fullPreview"
                If Not fileBytes.ContainsKey(CInt(Val(at(2)))) Then Return fail("Archivo desconocido")
                Dim pages As Integer = New iTextSharp.text.pdf.PdfReader(fileBytes(CInt(Val(at(2))))).NumberOfPages
                Dim first As Integer = CInt(Val(query("offset"))), count As Integer = CInt(Val(query("numberOfPages")))
                Return reply("value", New With {.baseUrl = documentServerBaseURL & "preview/" & at(2) & "/", .fileNames = Enumerable.Range(first + 1, Math.Max(0, Math.Min(count, pages - first))).Select(Function(p) p & ".png").ToList, .isFullyLoaded = first + count >= pages})
            Case "fileActions/libraryItems"
                Dim item = table("libraries").Find(Function(l) l("libraryItemId").ToString = If(query("libreryItemId"), at(If(at(2) = "addFileToRow", 4, 3))))
                Dim rows = table("libraryRows")
                Select Case at(2)
                    Case ""
                        Return reply("value", table("libraries").Where(Function(l) CInt(l("fromCompanyId")) = companyId).ToList)
                    Case "add"
                        addRow("libraries", "libraryItemId", New Dictionary(Of String, Object) From {{"fromCompanyId", companyId}, {"name", query("name")}, {"singularName", query("singularName")}, {"iconId", CInt(Val(query("iconId")))}, {"hideDefaultList", query("hideDefaultList") = "true"}, {"fields", postedValue(posted)}})
                        Return ok()
                End Select
                If item Is Nothing Then Return fail("Biblioteca desconocida")
                Dim row = rows.Find(Function(r) r("rowId").ToString = If(query("rowId"), at(5)) AndAlso r("library") Is item)
                Select Case at(2)
                    Case "remove"
                        table("libraries").Remove(item)
                    Case "addRow"
                        addRow("libraryRows", "rowId", New Dictionary(Of String, Object) From {{"library", item}, {"columns", postedValue(posted)}, {"files", New List(Of Model.API.gdFileInfo)}})
                    Case "getRows", "search"
                        Dim wanted As New List(Of Dictionary(Of String, Object))
                        If at(2) = "search" Then wanted.AddRange(CType(postedValue(posted), Object()).Cast(Of Dictionary(Of String, Object)))
                        Dim matches = rows.Where(Function(r) r("library") Is item AndAlso wanted.All(Function(w) CType(r("columns"), Object()).Cast(Of Dictionary(Of String, Object)).Any(Function(c) CStr(c("name")) = CStr(w("name")) AndAlso CStr(c("value")).Contains(CStr(w("value"))))))
                        Return reply("rows", page(matches, query).Select(Function(r) without(r, "library")).ToList)
                    Case Else
                        If row Is Nothing Then Return fail("Fila desconocida")
                        If at(2) = "removeRow" Then rows.Remove(row)
                        If at(2) = "editRow" Then row("columns") = postedValue(posted)
                        If at(2) = "addFileToRow" Then CType(row("files"), List(Of Model.API.gdFileInfo)).AddRange(filesIn(query("fileId")))
                End Select
                Return ok()
            Case "filePermissions/addToUser", "filePermissions/addToGroup", "filePermissions/addDefaultToUser", "filePermissions/addDefaultToGroup"
                Dim isDefault As Boolean = path(1).Contains("Default")
                Dim who As String = If(path(1).EndsWith("User"), "userId", "groupId")
                Dim targets = ids(at(3))
                For i As Integer = 0 To targets.Count - 1
                    Dim target As Integer = targets(i)
                    For Each fileId In If(isDefault, {0}.ToList, ids(query("fileIdsSeparatedByComma")))
                        table(path(1)).RemoveAll(Function(p) CInt(p(who)) = target AndAlso CInt(p("fileId")) = fileId)
                        table(path(1)).Add(New Dictionary(Of String, Object) From {{"companyId", CInt(path(2))}, {who, target}, {"fileId", fileId}, {"permissions", permission(query, If(isDefault, "SeparatedByComma", ""), If(isDefault, i, 0))}, {"senderUserId", at(4)}})
                    Next
                Next
                Return ok()
            Case "filePermissions/user", "filePermissions/group", "filePermissions/userDefault", "filePermissions/groupDefault"
                Dim isDefault As Boolean = path(1).EndsWith("Default")
                Dim kept = table(If(isDefault, "addDefaultTo", "addTo") & If(path(1).StartsWith("user"), "User", "Group")).Where(Function(p) CInt(p("companyId")) = CInt(path(2)) AndAlso If(isDefault, CStr(p("senderUserId")) = at(3), CInt(p("fileId")) = CInt(Val(at(3))))).Select(Function(p) without(p, "senderUserId", If(isDefault, "fileId", ""))).ToList
                Return reply(If(isDefault, "defaultPermissions", "userPermissions"), kept)
            Case "filePermissions/removeFromAllUsers", "filePermissions/removeFromAllGroups"
                Dim chosen = ids(query("fileIdsSeparatedByComma"))
                table(If(path(1).EndsWith("Users"), "addToUser", "addToGroup")).RemoveAll(Function(p) CInt(p("companyId")) = CInt(path(2)) AndAlso chosen.Contains(CInt(p("fileId"))))
                Return ok()
            Case "filePermissions/removeDefaultFromAllUsers", "filePermissions/removeDefaultFromAllGroup"
                table(If(path(1).EndsWith("Users"), "addDefaultToUser", "addDefaultToGroup")).RemoveAll(Function(p) CInt(p("companyId")) = CInt(path(2)) AndAlso CStr(p("senderUserId")) = at(3))
                Return ok()

            Case "collections/standardcollections", "collections/allcollections", "collections/smartcollections"
                Dim smart As Boolean = path(1) = "smartcollections"
                Dim kind As String = If(smart, "smartCollections", "collections")
                Dim chosen = table(kind).Find(Function(c) c("collectionId").ToString = If(query("collectionId"), at(3)))
                Select Case at(2)
                    Case "add"
                        Dim added = addRow(kind, "collectionId", New Dictionary(Of String, Object) From {{"name", query("name")}, {"fromUserId", CInt(Val(query("userId")))}, {"fromCompanyId", CInt(Val(query("companyId")))}, {"parentId", CInt(Val(query("parentCollectionId")))}, {"files", New List(Of Integer)}})
                        If smart Then added("conditions") = json.DeserializeObject(query("collectionConditions"))
                        Return ok()
                    Case "remove", "update"
                        If chosen Is Nothing Then Return fail("Colección desconocida")
                        If at(2) = "remove" Then table(kind).Remove(chosen) Else chosen("name") = query("newName")
                        If at(2) = "update" AndAlso smart Then chosen("conditions") = json.DeserializeObject(query("collectionConditions"))
                        Return ok()
                    Case "files"
                        Dim fileIds = ids(posted.Substring(posted.IndexOf("=") + 1).Replace("%2C", ","))
                        For Each c In table(kind).Where(Function(x) ids(at(3)).Contains(CInt(x("collectionId"))))
                            Dim held = CType(c("files"), List(Of Integer))
                            If at(4) = "add" Then held.AddRange(fileIds.Except(held)) Else held.RemoveAll(Function(id) fileIds.Contains(id))
                        Next
                        Return ok()
                    Case "content"
                        If chosen Is Nothing Then Return fail("Colección desconocida")
                        Return reply("metadata", page(files.Where(Function(f) CType(chosen("files"), List(Of Integer)).Contains(f.fileId)), query))
                    Case "search"
                        Return reply("value", page(table("collections").Concat(table("smartCollections")).Where(Function(c) CStr(c("name")).ToLower.Contains((If(query("searchStr"), "")).ToLower)).Select(Function(c) without(c, "files", "conditions")), query))
                End Select
                Dim rowsOf = Function(k As String) table(k).Where(Function(c) CInt(c("fromCompanyId")) = CInt(Val(at(2))) AndAlso CInt(c("fromUserId")) = CInt(Val(at(3))) AndAlso CInt(c("parentId")) = CInt(Val(query("parentCollectionId"))))
                If path(1) = "allcollections" Then Return reply("value", page(rowsOf("collections").Concat(rowsOf("smartCollections")).Select(Function(c) without(c, "files", "conditions")), query))
                Return reply("value", page(rowsOf(kind).Select(Function(c) without(c, "files", If(smart, "", "conditions"))), query))
            Case "chat/conversations", "chat/notifications", "chat/fastNotifications"
                Dim user As Integer = CInt(Val(at(If(path.Length > 4 AndAlso path(2) = "messages", If(path(3) = "send", 4, 3), 2))))
                Dim messages = table("messages")
                Dim shown = Function(m As Dictionary(Of String, Object)) without(m, "seen")
                If path(1).EndsWith("otifications") Then
                    Dim unseen = messages.Where(Function(m) CInt(m("toUserId")) = user AndAlso Not CBool(m("seen"))).ToList
                    unseen.ForEach(Sub(m) m("seen") = True)
                    Return reply("messages", unseen.Select(shown).ToList)
                End If
                If at(2) = "messages" AndAlso at(3) = "send" Then
                    Dim sent As Dictionary(Of String, Object) = Nothing
                    For Each recipient In ids(at(5))
                        sent = addRow("messages", "messageId", New Dictionary(Of String, Object) From {{"companyId", companyId}, {"fromUserId", user}, {"toUserId", recipient}, {"message", query("message")}, {"attachedFileIds", ids(query("attachedFileIdsSeparatedByComma"))}, {"messageDate", Now}, {"seen", False}})
                    Next
                    Return If(sent Is Nothing, fail("Sin destinatarios"), reply("message", shown(sent)))
                End If
                If at(2) = "messages" Then
                    Dim other As Integer = CInt(Val(at(4)))
                    Return reply("messages", page(messages.Where(Function(m) (CInt(m("fromUserId")) = user AndAlso CInt(m("toUserId")) = other) OrElse (CInt(m("fromUserId")) = other AndAlso CInt(m("toUserId")) = user)).Reverse, query).Select(shown).ToList)
                End If
                Dim others = messages.Where(Function(m) CInt(m("fromUserId")) = user OrElse CInt(m("toUserId")) = user).GroupBy(Function(m) If(CInt(m("fromUserId")) = user, CInt(m("toUserId")), CInt(m("fromUserId"))))
                Return reply("conversations", others.Select(Function(g) New With {.companyId = companyId, .fromUserId = user, .toUserId = g.Key, .lastActivityDate = g.Max(Function(m) CDate(m("messageDate"))), .recipientUserInfo = New With {accountById(g.Key.ToString).idUser, accountById(g.Key.ToString).mail, accountById(g.Key.ToString).name}}).ToList)
            Case "pprivate/getInfoFromImagatzem"
                Dim found = files.Where(Function(f) Not f.inTrash AndAlso f.name.ToLower.Contains((If(query("txtsearch"), "")).ToLower)).ToList
                Return reply("items", found.Select(Function(f, i) New With {.name = f.name, .value = f.fileId.ToString, .order = i}).ToList)
        End Select
        Return Nothing
    End Function

    ''' <summary>The row without the keys that only the server keeps.</summary>
    Private Function without(ByVal row As Dictionary(Of String, Object), ParamArray keys As String()) As Dictionary(Of String, Object)
        Return row.Where(Function(p) Not keys.Contains(p.Key)).ToDictionary(Function(p) p.Key, Function(p) p.Value)
    End Function

End Class
