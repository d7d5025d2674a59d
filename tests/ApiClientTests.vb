''' <summary>VelbeZo.API's administration and tablet calls against the stand-in API server.</summary>
Public Class ApiClientTests

    Private Const distributorMail As String = "distribuidor@ejemplo.com"
    Private ReadOnly token As String
    Private ReadOnly tablet As String = DocumentServerClientTests.unique("Tableta ")

    Public Sub New()
        token = New VelbeZo.API.Login().requestToken(server.userMail, server.userPassword).value
    End Sub

    Private Shared Function distributorToken() As String
        Return New VelbeZo.API.Login().requestDistributorToken(distributorMail, server.userPassword).value
    End Function

    ''' <summary>Sends the document to the tablet as the signing client does, in chunks.</summary>
    Private Shared Sub sendToTablet(ByVal token As String, ByVal tablet As String, ByVal name As String, ByVal data As Byte())
        Dim upload As New VelbeZo.API.upload
        Dim id As String = upload.uploadChunk("", token, "-", "base64chunk=" & Convert.ToBase64String(data)).upload_id
        upload.commitChunkedUpload(id, token, "-", name, tablet)
    End Sub

    Private Shared Function textOf(ByVal pdf As Byte()) As String
        Dim path As String = IO.Path.Combine(newFolder(), "doc.pdf")
        File.WriteAllBytes(path, pdf)
        Return pdfText(path)
    End Function

    Private Shared Function formField(ByVal question As String) As String
        Return "form=" & Web.HttpUtility.UrlEncode("[{""pregunta"":""" & question & """,""esRespuestaTexto"":true,""idPregunta"":""1""}]")
    End Function

    ''' <summary>A company of a new distributor, and the tokens of both.</summary>
    Private Shared Function newCompany() As String()
        Dim mail As String = DocumentServerClientTests.unique("d") & "@ejemplo.com"
        Call New VelbeZo.API.Distributors().addDistributor(distributorToken(), "Reventa", mail, "", "B1", "clave", "1", "")
        Dim reseller As String = New VelbeZo.API.Login().requestDistributorToken(mail, "clave").value
        Dim companies As New VelbeZo.API.Companies
        companies.addCompany(reseller, "Clínica", "c" & mail, "", "B2", "", "clave", "1", "2", "100")
        Dim company = New VelbeZo.API.Distributors().getDistributor(reseller).distributor
        Return {company.Companies.Single.idCompany.ToString, New VelbeZo.API.Login().requestToken("c" & mail, "clave").value, company.idDistributor.ToString, reseller}
    End Function

    <Fact>
    Sub DistributorLogsInAndRecoversAPassword()
        Dim login As New VelbeZo.API.Login
        Assert.Equal(distributorMail, New VelbeZo.API.Distributors().getDistributor(distributorToken()).distributor.mail)
        Assert.False(login.requestDistributorToken(distributorMail, "mala").success)
        Assert.False(login.requestDistributorToken(server.userMail, server.userPassword).success)
        Assert.True(login.recoverPassword(distributorMail).success)
        Assert.Contains(server.sentMails, Function(m) m.Key = distributorMail)
        Assert.False(login.recoverPassword("nadie@ejemplo.com").success)
    End Sub

    <Fact>
    Sub DistributorAdministersItsCompanies()
        Dim reseller As String = distributorToken()
        Dim companies As New VelbeZo.API.Companies
        Dim mail As String = DocumentServerClientTests.unique("e") & "@ejemplo.com"
        Assert.True(companies.checkEmailAvailability(reseller, mail).success)
        Assert.True(companies.addCompany(reseller, "Óptica", mail, "", "B3", "", "clave", "1", "3", "200").success)
        Assert.False(companies.checkEmailAvailability(reseller, mail).success)
        Dim id As String = New VelbeZo.API.Distributors().getDistributor(reseller).distributor.Companies.Single(Function(c) c.mail = mail).idCompany.ToString
        Assert.Equal(3, companies.getCompanyAsDistributor(id, reseller).company.options.licenceTabletLimit)
        Assert.Equal("Óptica Sur", companies.updateCompany(id, reseller, "Óptica Sur", mail, "", "B3", "", "1", "4", "200").company.name)
        Assert.Equal("Óptica Sur", companies.getCompany(New VelbeZo.API.Login().requestToken(mail, "clave").value).company.name)
        Assert.False(companies.addCompany(token, "Otra", "x" & mail, "", "", "", "clave", "1", "1", "1").success)
        Assert.True(companies.removeCompanies(id, reseller).success)
        Assert.False(companies.getCompanyAsDistributor(id, reseller).success)
    End Sub

    <Fact>
    Sub AddsADemoCompany()
        Dim mail As String = DocumentServerClientTests.unique("demo") & "@ejemplo.com"
        Dim companies As New VelbeZo.API.Companies
        Assert.True(companies.addDemoCompany("Demo", mail, "clave", "").success)
        Assert.False(companies.addDemoCompany("Demo", mail, "clave", "").success)
        Dim options = companies.getCompany(New VelbeZo.API.Login().requestToken(mail, "clave").value).company.options
        Assert.Equal({0, 30, 1}, {options.licenceMode, options.demoModeDaysRemaining, CInt(options.licenceIsValid) * -1})
    End Sub

    <Fact>
    Sub DistributorAdministersItsDistributors()
        Dim reseller As String = distributorToken()
        Dim distributors As New VelbeZo.API.Distributors
        Dim mail As String = DocumentServerClientTests.unique("r") & "@ejemplo.com"
        ' Base64 and names hold "+", "/", "=" and "&", which reach the server unchanged.
        Assert.True(distributors.addDistributor(reseller, "Norte & Sur", mail, "", "B4", "cla&ve", "1", "iVB+/w==").success)
        Dim child = distributors.getDistributors(reseller).distributors.Single(Function(d) d.mail = mail)
        Assert.Equal({"1", "Norte & Sur", "iVB+/w=="}, {child.parentDistributor.ToString, child.name, child.logoBase64})
        Assert.True(New VelbeZo.API.Login().requestDistributorToken(mail, "cla&ve").success)
        Assert.Equal(mail, distributors.searchDistributors(reseller, "norte & sur", mail, "", "", "", "", "", "").distributors.Single.mail)
        Dim disabled = distributors.updateDistributor(child.idDistributor.ToString, reseller, "Norte & Sur", "B4", mail, "", "", "1", "R0l+/w==", "false").distributor
        Assert.Equal({"False", "R0l+/w=="}, {disabled.enabled.ToString, disabled.logoBase64})
        Assert.False(New VelbeZo.API.Login().requestDistributorToken(mail, "cla&ve").success)
        Assert.True(distributors.removeDistributors(child.idDistributor.ToString, reseller).success)
        Assert.DoesNotContain(distributors.getDistributors(reseller).distributors, Function(d) d.mail = mail)
    End Sub

    <Fact>
    Sub CountsTheSignaturesOfCompaniesAndDistributors()
        Dim company = newCompany()
        sendToTablet(company(1), tablet, "a.pdf", DocumentServerClientTests.pdf(1))
        Assert.True(New VelbeZo.API.pprivate().signDocument(company(1), "a.pdf", "1", "1", "1", "10", "10", tablet, "").success)
        Dim companies As New VelbeZo.API.Companies
        Assert.Equal(1, companies.getCurrentMonthSignatureCount(company(0), company(1)).value)
        Assert.Equal(1, companies.getTotalSignatureCount(company(0), company(3)).value)
        Assert.Equal(1, companies.getYearlySignatureCount(company(0), company(1), Now.Year.ToString).value(Now.Month - 1))
        Dim distributors As New VelbeZo.API.Distributors
        Assert.Equal(1, distributors.getTotalSignatureCount(company(2), company(3)).value)
        Assert.Equal(1, distributors.getYearlySignatureCount(company(2), company(3), Now.Year.ToString).value.Sum)
        Assert.False(companies.getTotalSignatureCount("1", company(3)).success)
    End Sub

    <Fact>
    Sub TheTabletSignsAPendingDocument()
        Dim original = DocumentServerClientTests.pdf(2)
        ' A name with "&", "+" and "#" stays one name on the way to the server.
        Dim name As String = "contrato & anexo+1 #2.pdf"
        sendToTablet(token, tablet, name, original)
        Dim tabletCalls As New VelbeZo.API.pprivate
        Assert.Equal(name, tabletCalls.checkDocumentPendingSign(token, tablet).value)
        Dim metadata = tabletCalls.getPDFMetadata(token, name, tablet)
        Assert.Equal({2, 595, 842}, {metadata.numPages, metadata.width, metadata.height})
        Assert.Equal(original, DocumentServerClientTests.bytes(tabletCalls.downloadDocument(token, name, tablet)))
        Assert.True(tabletCalls.signDocument(token, name, "100", "100", "2", "120", "60", tablet, "").success)
        Assert.Contains("Firmado en " & tablet, textOf(DocumentServerClientTests.bytes(tabletCalls.downloadSignedDocument(token, name, tablet))))
        Assert.False(tabletCalls.checkDocumentPendingSign(token, tablet).success)
    End Sub

    <Fact>
    Sub CancelsADocumentOnTheTablet()
        sendToTablet(token, tablet, "anulado.pdf", DocumentServerClientTests.pdf(1))
        Dim tabletCalls As New VelbeZo.API.pprivate
        Assert.True(tabletCalls.cancelDocument(token, "anulado.pdf", tablet).success)
        Assert.False(tabletCalls.checkDocumentPendingSign(token, tablet).success)
        Assert.Null(tabletCalls.downloadDocument(token, "anulado.pdf", tablet))
    End Sub

    <Fact>
    Sub TheTabletSignsAPendingForm()
        Dim company = newCompany()
        Assert.True(New VelbeZo.API.upload().uploadForm(company(1), "-", formField("¿Alergias?")).success)
        Dim tabletCalls As New VelbeZo.API.pprivate
        Assert.True(tabletCalls.checkFormPendingSign(company(1), tablet).userForm.recibido)
        Assert.Equal(1, tabletCalls.getFormPDFMetadata(company(1), tablet).numPages)
        Assert.Null(tabletCalls.downloadForm(company(1), tablet))
        Assert.True(tabletCalls.signForm(company(1), "1", "1", "10", "10", tablet, "").success)
        Assert.Contains("¿Alergias?", textOf(DocumentServerClientTests.bytes(tabletCalls.downloadForm(company(1), tablet))))
    End Sub

    <Fact>
    Sub UpdatesAPendingForm()
        Dim company = newCompany()
        Dim upload As New VelbeZo.API.upload
        Assert.False(upload.updateForm(company(1), "-", formField("Nada")).success)
        upload.uploadForm(company(1), "-", formField("¿Fuma?"))
        Assert.True(upload.updateForm(company(1), "-", formField("¿Bebe?")).success)
        Call New VelbeZo.API.pprivate().signForm(company(1), "1", "1", "10", "10", tablet, "")
        Dim text As String = textOf(DocumentServerClientTests.bytes(New VelbeZo.API.pprivate().downloadForm(company(1), tablet)))
        Assert.Contains("¿Bebe?", text)
        Assert.DoesNotContain("¿Fuma?", text)
    End Sub

    <Fact>
    Sub UploadsADocumentFromAURL()
        Dim original = DocumentServerClientTests.pdf(1)
        Dim path As String = IO.Path.Combine(newFolder(), "remoto~~.pdf")
        File.WriteAllBytes(path, original)
        Dim url As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(New Uri(path).AbsoluteUri))
        Assert.Contains("+", url)
        Assert.True(New VelbeZo.API.upload().commitFromURL(url, "remoto.pdf", token, "-", tablet).success)
        Assert.Equal(original, DocumentServerClientTests.bytes(New VelbeZo.API.pprivate().downloadDocument(token, "remoto.pdf", tablet)))
    End Sub

    <Fact>
    Sub ChecksTheHashesOfSignedDocuments()
        Dim original = DocumentServerClientTests.pdf(1)
        sendToTablet(token, tablet, "hash.pdf", original)
        Dim tabletCalls As New VelbeZo.API.pprivate
        Dim hash As String = settingsCS.md5Class.GetMd5Hash(Convert.ToBase64String(original))
        Assert.False(tabletCalls.checkSignedDocumentHash(token, hash).success)
        tabletCalls.signDocument(token, "hash.pdf", "1", "1", "1", "10", "10", tablet, "")
        Dim checked = tabletCalls.checkSignedDocumentHash(token, hash)
        Assert.Equal({hash, server.userMail}, {checked.hashObject.OriginalDocumentHash, checked.hashObject.userId})
        Assert.Equal(Now.ToString("dd/MM/yyyy"), checked.strDate.Substring(0, 10))
        Assert.True(tabletCalls.checkSignedDocumentHashes(token, hash).success)
        Assert.False(tabletCalls.checkSignedDocumentHashes(token, hash & ",otro").success)
    End Sub

End Class
