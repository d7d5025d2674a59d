Imports settingsCS

Public Class SettingsTests

    <Fact>
    Sub StoredSettingsSurviveANewStore()
        localSettings.removeSignStatus("u1", "doc.pdf")
        localSettings.addSignStatus("u1", "doc.pdf", "signed")
        localSettings.addSignStatus("u1", "doc.pdf", "pending")
        localSettings.addCoordinate("u1", "10,20")
        localSettings.addCoordinate("u1", "30,40")
        localSettings.token = "tok"
        ' A new store reads the same file, as a new process would.
        Dim common As Dictionary(Of String, String) = settingsHandler.defaultInCommonApplicationData.getValue("signStatus", Nothing)
        Assert.Equal("signed", common("u1doc.pdf"))
        Assert.Equal("signed", localSettings.signStatus("u1", "doc.pdf"))
        Assert.Equal("30,40", localSettings.getStoredCoordinates("u1"))
        Assert.Equal("tok", settingsHandler.defaultInLocalApplicationData.getValue("token", ""))

        localSettings.removeSignStatus("u1", "doc.pdf")
        localSettings.removeCoordinate("u1")
        Assert.Equal("none", localSettings.signStatus("u1", "doc.pdf"))
        Assert.Equal("", localSettings.getStoredCoordinates("u1"))
        localSettings.deleteAllSettings()
        Assert.Equal("", localSettings.token)
    End Sub

    <Fact>
    Sub ServerFoldersAndConnectionStrings()
        Assert.EndsWith("\docs.portal.example\Ficheros\iPad\u7\", localSettings.pathForDSLopdDocumentsToSign("u7"))
        Dim userFiles As String = localSettings.userFilesPath("u7")
        Assert.True(Directory.Exists(userFiles))
        Assert.Throws(Of ArgumentException)(Function() localSettings.userFilesPath("..\otro"))
        Assert.Throws(Of ArgumentException)(Function() localSettings.pathForDSLopdDocumentsToSign("..\..\x"))
        Assert.True(Directory.Exists(localSettings.uploadPath))
        Assert.NotEqual(localSettings.tempPath, localSettings.tempPath)
        Assert.EndsWith("\imagenesFirma\", localSettings.pathForSignatureImages)
        Assert.True(Directory.Exists(localSettings.tempPathDirectory))
        ' Only the production server has connection strings.
        Assert.Equal("", localSettings.connectionStringLOPD)
        Assert.Equal("", localSettings.connectionStringApiFirmas)
    End Sub

    <Fact>
    Sub UnixTimeConversions()
        Assert.Equal(60.0, localSettings.dateToUTC(New Date(1970, 1, 1, 0, 1, 0)))
        Dim offset = TimeZone.CurrentTimeZone.GetUtcOffset(Now)
        Assert.Equal(New Date(1970, 1, 2).Add(offset), localSettings.UTCDateToDateObj("86400"))
        Assert.Equal(New Date(1970, 1, 1).Add(offset), localSettings.UTCDateToDateObj(""))
    End Sub

    <Fact>
    Sub SendsHtmlMailWithBccAttachmentAndImages()
        Dim smtp As New StandIn.SmtpServer(2526)
        smtp.Start()
        Try
            Dim attachment = Path.Combine(Path.GetTempPath(), "adjunto.txt")
            File.WriteAllText(attachment, "contenido adjunto")
            Dim image = Path.Combine(Path.GetTempPath(), "logo.png")
            File.WriteAllBytes(image, Convert.FromBase64String("iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAIAAACQd1PeAAAADElEQVR4nGP4//8/AAX+Av4N70a4AAAAAElFTkSuQmCC"))
            ' A domain of its own reads the SMTP port from the tests' configuration even after other
            ' tests have loaded System.Web, which replaces the configuration of this domain.
            Dim domain = AppDomain.CreateDomain("mail", Nothing, AppDomain.CurrentDomain.SetupInformation)
            Try
                Dim sender = CType(domain.CreateInstanceAndUnwrap(GetType(MailSending).Assembly.FullName, GetType(MailSending).FullName), MailSending)
                sender.send(attachment, image)
            Finally
                AppDomain.Unload(domain)
            End Try
            Assert.Single(smtp.messages)
            Dim message = smtp.messages(0)
            Assert.Equal({"a@example.com", "b@example.com", "hidden@example.com"}, message.recipients.ToArray)
            Assert.DoesNotContain("hidden@example.com", message.data)
            Assert.Contains("Subject: Asunto", message.data)
            Assert.Contains("adjunto.txt", message.data)
            Assert.Contains("content-id: <img0>", message.data.ToLower)
            Assert.Contains("text/html", message.data)
        Finally
            smtp.Stop()
        End Try
    End Sub

    <Fact>
    Sub Hashes()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", md5Class.GetMd5Hash("abc"))
        Assert.Equal("ba7816bf8f01cfea414140de5dae2223b00361a396177a9cb410ff61f20015ad", sha256.GetShaHash("abc"))
        Assert.Equal(sha256.GetShaHash("abcsalt"), sha256.GetShaHash("abc", "salt"))
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllText(file, "abc")
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", md5Class.GetFileMD5(file))
        Assert.Equal("BA7816BF8F01CFEA414140DE5DAE2223B00361A396177A9CB410FF61F20015AD", sha256.GetFileSha(file))
    End Sub

    <Fact>
    Sub ObjectToStringAndBack()
        Dim values As New Dictionary(Of String, String) From {{"a", "1"}, {"b", "dos"}}
        Dim back As Dictionary(Of String, String) = serializer.stringToObject(serializer.objectToString(values))
        Assert.Equal(values, back)
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() serializer.objectToString(New Stopwatch))
    End Sub

    <Fact>
    Sub EncryptTextIsStableAndReversible()
        Dim encrypted = Encrypt.EncryptText("contraseña")
        Assert.Equal(encrypted, Encrypt.EncryptText("contraseña"))
        Assert.NotEqual("contraseña", encrypted)
        Assert.Equal("contraseña", Encrypt.DecryptText(encrypted))
        Assert.NotEqual(encrypted, Encrypt.EncryptText("contraseña", "otra clave"))
        Assert.Equal("x", Encrypt.DecryptText(Encrypt.EncryptText("x", "k"), "k"))
    End Sub

    <Fact>
    Sub CultureCodes()
        Assert.Equal("af-ZA", uicultures.Afrikaans_South_Africa)
        Assert.Equal("ar-SA", uicultures.Arabic_Saudi_Arabia)
        Assert.Equal("ps-AF", uicultures.Pashto_Afghanistan)
    End Sub

End Class

Public Class MailSending
    Inherits MarshalByRefObject

    Public Sub send(ByVal attachment As String, ByVal image As String)
        Dim sender As New mailSender("from@example.com", "user", "pwd", "127.0.0.1", False, "reply@example.com")
        sender.sendMail({"a@example.com", "b@example.com"}, {"hidden@example.com"}, "Asunto", "<b>Hola</b><img src=""cid:img0"">", attachment, {image})
    End Sub
End Class
