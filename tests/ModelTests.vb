Imports DAL
Imports Model
Imports settingsCS

''' <summary>
''' The brains keep their tables where DAL's settings of the default folder point: a new SQLite
''' database for this run.
''' </summary>
Public Module ModelDatabase
    Private ready As Boolean

    Public Sub useTestDatabase()
        If ready Then Exit Sub
        For Each leftover In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "dalconfig*.txt")
            File.Delete(leftover)
        Next
        databaseSettings.saveConnectionSettings(databaseSettings.SQLType.SQLite, "APIFirmas", Path.Combine(newFolder(), "model.sqlite"), "", "", "", "", "", "")
        ready = True
    End Sub
End Module

Public Class ModelTests

    Public Sub New()
        useTestDatabase()
    End Sub

    Private Shared Function unique(prefix As String) As String
        Return prefix & Guid.NewGuid.ToString("N").Substring(0, 8) & "@example.com"
    End Function

    <SQLiteFact>
    Sub Distributors()
        Dim brain As New DistributorsBrain
        Dim parentMail = unique("padre")
        brain.addDistributor("Padre", parentMail, "", "B1", 0, "clave", "", Nothing)
        Assert.Throws(Of Exception)(Sub() brain.addDistributor("Otro", parentMail, "", "B2", 0, "x", "", Nothing))
        Dim parent = brain.getDistributorbyMail(parentMail)
        Assert.Equal(sha256.GetShaHash("clave", parent.passwordSalt), parent.passwordHash)
        Dim childMail = unique("hijo")
        brain.addDistributor(New Distributor With {.name = "Hijo", .mail = childMail, .CIF = "B3", .contactMails = "", .passwordHash = "", .passwordSalt = "", .logoBase64 = "", .parentDistributor = parent.idDistributor, .enabled = True, .other = New DistributorOtherInfo})
        Dim child = brain.getDistributorbyMail(childMail)
        Assert.Equal(child.idDistributor, brain.getChildDistributors(parent.idDistributor).Single.idDistributor)
        Assert.Equal(parent.idDistributor, child.parentDistributorObj.idDistributor)
        Assert.Equal("Hijo", parent.childDistributors.Single.name)
        Assert.Null(brain.getChildDistributors(child.idDistributor))
        ' A distributor without CIF, mail, hashes, logo or other still reads as text.
        Assert.StartsWith("0 --- Nuevo --- ", New Distributor With {.name = "Nuevo"}.ToString)

        Dim companies As New CompaniesBrain
        Dim companyMail = unique("empresa")
        companies.addCompany("Empresa", companyMail, "", "C1", child.idDistributor, "pwd")
        Dim company = companies.getCompanyByMail(companyMail)
        Assert.Equal("Empresa", child.Companies.Single.name)
        Assert.True(Distributor.companyBelongsToDistributor(company.idCompany, parent))
        Assert.False(Distributor.companyBelongsToDistributor(company.idCompany + 1000, parent))

        child.name = "Hijo 2"
        brain.updateDistributor(child.idDistributor, child, "nueva")
        Dim updated = brain.getDistributor(child.idDistributor)
        Assert.Equal("Hijo 2", updated.name)
        Assert.Equal(sha256.GetShaHash("nueva", updated.passwordSalt), updated.passwordHash)
        Assert.Throws(Of Exception)(Sub() brain.updateDistributor(child.idDistributor + 1, child))
        Assert.Contains(brain.getAllDistributor(), Function(d) d.mail = childMail)
        Assert.Equal(childMail, brain.searchDistributor(conditions:={New selectCondition("name", selectCondition.operatorEnum.equals, "Hijo 2")}).Single.mail)
        brain.removeDistributor(child.idDistributor)
        Assert.Null(brain.getDistributor(child.idDistributor))
    End Sub

    <SQLiteFact>
    Sub Companies()
        Dim brain As New CompaniesBrain
        Dim mail = unique("empresa")
        Dim cif = Guid.NewGuid.ToString
        brain.addCompany("Empresa", mail, "a@x.com", cif, 77, "pwd", New CompanyOptions With {.licenceTabletLimit = 3})
        brain.addCompany(New Company With {.name = "Segunda", .mail = unique("segunda"), .idDistributor = 77, .passwordHash = "h", .passwordSalt = "s", .CIF = "C2", .contactMails = ""})
        ' A company without contact mails is refused, and the changes after it are stored all the same.
        brain.addCompany(New Company With {.name = "Sin contactos", .mail = unique("tercera"), .idDistributor = 77, .passwordHash = "h", .passwordSalt = "s", .CIF = "C3"})
        Dim company = brain.getCompanyByMail(mail)
        Assert.Equal(3, company.options.licenceTabletLimit)
        Assert.Equal(sha256.GetShaHash("pwd", company.passwordSalt), company.passwordHash)
        Dim oldHash = company.passwordHash
        company.name = "Empresa 2"
        brain.updateCompany(company.idCompany, company)
        Assert.Equal(oldHash, brain.getCompany(company.idCompany).passwordHash)
        brain.updateCompany(company.idCompany, company, "otra")
        Dim updated = brain.getCompany(company.idCompany)
        Assert.Equal("Empresa 2", updated.name)
        Assert.Equal(sha256.GetShaHash("otra", updated.passwordSalt), updated.passwordHash)
        Assert.Equal(2, brain.getCompanysForDistributor(77).Count)
        Assert.Equal("Empresa 2", brain.searchCompany(conditions:={New selectCondition("CIF", selectCondition.operatorEnum.equals, cif)}).Single.name)
        Assert.True(brain.getAllCompany().Count >= 2)
        brain.removeCompany(company.idCompany)
        Assert.Null(brain.getCompany(company.idCompany))
        brain.removeCompanysForDistributor(77)
        Assert.Empty(brain.getCompanysForDistributor(77))
    End Sub

    <SQLiteFact>
    Sub SessionTokens()
        Dim companies As New CompaniesBrain
        Dim companyMail = unique("empresa")
        companies.addCompany("Con token", companyMail, "", "", 55, "pwd")
        Dim company = companies.getCompanyByMail(companyMail)
        Dim brain As New TokensBrain
        Dim token = brain.addToken("usuario", 55, company.idCompany)
        Dim stored = brain.getTokenByToken(token.token)
        Assert.False(stored.isAlternativeToken)
        Assert.Equal("Con token", stored.company.name)
        ' A token that could not be stored is refused, not handed back as valid.
        Assert.Throws(Of Exception)(Sub() Call New TokensBrain().addToken(New Token With {.userId = "sin token"}))
        Dim alternative = brain.addToken("usuario", 55, company.idCompany, 4)
        Assert.True(brain.getToken(alternative.token).isAlternativeToken)
        brain.addToken(New Token With {.token = "manual", .userId = "u2", .idDistributor = 56, .generated = Now, .idAlternativeLogin = -1})
        Assert.Equal("u2", brain.getToken("manual").userId)
        stored.idDistributor = 57
        stored.userId = "otro"
        brain.updateToken(stored.idToken, stored)
        Assert.Equal(57, brain.getTokenByToken(token.token).idDistributor)
        Assert.Equal("usuario", brain.getTokenByToken(token.token).userId)
        Assert.Single(brain.getTokensForDistributor(55))
        Assert.Single(brain.searchToken(conditions:={New selectCondition("userId", selectCondition.operatorEnum.equals, "u2")}))
        Assert.True(brain.getAllToken().Count >= 3)
        brain.removeToken(stored.idToken)
        Assert.Null(brain.getToken(token.token))
        brain.removeTokensForCompany(company.idCompany)
        brain.removeTokensForDistributor(56)
        Assert.Empty(brain.getTokensForDistributor(55))
        Assert.Null(brain.getToken("manual"))
    End Sub

    <SQLiteFact>
    Sub Tablets()
        Dim brain As New TabletsBrain
        Dim mail = unique("tablet")
        brain.addTablet(mail, "iPad 1", "1.0", "dev1", Now)
        brain.addTablet(New Tablet With {.userMail = mail, .tabletName = "iPad 2", .appVersion = "1.0", .deviceToken = "dev2", .lastActiveDate = Now.AddMinutes(-5)})
        Dim first = brain.getTabletByName(mail, "iPad 1")
        Assert.True(first.active)
        Assert.False(brain.getTabletByName(mail, "iPad 2").active)
        first.tabletName = "iPad uno"
        brain.updateTablet(first.idTablet, first)
        Assert.Equal("iPad uno", brain.getTablet(first.idTablet).tabletName)
        Assert.Equal(2, brain.getTabletsByMail(mail).Count)
        Assert.Single(brain.searchTablet(conditions:={New selectCondition("deviceToken", selectCondition.operatorEnum.equals, "dev2")}))
        Assert.True(brain.getAllTablet().Count >= 2)
        brain.removeTablet(first.idTablet)
        Assert.Null(brain.getTablet(first.idTablet))
    End Sub

    <SQLiteFact>
    Sub SignatureCounts()
        Dim brain As New SignatureCountPerMonthBrain
        Dim company = New Random().Next(100000, 900000)
        brain.increaseCounter(202403, 9, company)
        brain.increaseCounter(202403, 9, company)
        brain.increaseCounter(202412, 9, company)
        brain.increaseCounter(202501, 9, company)
        Assert.Equal(2, brain.getMonthCounterByCompany(202403, company))
        Assert.Equal(4, brain.getTotalCounterByCompany(company))
        Dim year = brain.getYearlyCountersByCompany(2024, company)
        Assert.Equal({0, 0, 2, 0, 0, 0, 0, 0, 0, 0, 0, 1}, year.ToArray)
        Assert.Equal(12, brain.getYearlyCountersByDistributor(2024, 9).Count)
        Assert.True(brain.getTotalCounterByDistributor(9) >= 4)
        Dim rows = brain.searchSignatureCountPerMonthObj(conditions:={New selectCondition("idCompany", selectCondition.operatorEnum.equals, company)})
        Assert.Equal(3, rows.Count)
        brain.removeSignatureCountPerMonthObj(rows(0).idSignatureCountPerMonth)
        Assert.Equal(2, brain.searchSignatureCountPerMonthObj(conditions:={New selectCondition("idCompany", selectCondition.operatorEnum.equals, company)}).Count)
    End Sub

    <SQLiteFact>
    Sub SignedDocumentHashes()
        Dim brain As New SignedDocumentHashesBrain
        Dim user = Guid.NewGuid.ToString
        brain.addSignedDocumentHash("original1", "firmado-" & user, user, New Date(2024, 5, 1))
        brain.addSignedDocumentHash("original2", "otro-" & user, user, New Date(2024, 5, 2))
        Dim found = brain.getSignedDocumentHash("firmado-" & user)
        Assert.Equal("original1", found.OriginalDocumentHash)
        Assert.Equal(New Date(2024, 5, 1), found.SignatureDate)
        Assert.Equal(2, brain.getAllSignedDocumentHashByUserId(user).Count)
        Assert.True(brain.getAllSignedDocumentHash().Count >= 2)
    End Sub

    <SQLiteFact>
    Sub DSLopdUsers()
        Dim brain As New UsuariosDSLopdBrain
        brain.usrs.add(New UsuarioDSLopd With {.UserCod = "U100", .UserPwd = "secreta"})
        brain.usrs.synchronize(True)
        Assert.Equal("secreta", brain.getUser("U100").UserPwd)
        Assert.Null(brain.getUser("nadie"))
        Assert.True(brain.passwordIsValid("U100", "secreta"))
        Assert.False(brain.passwordIsValid("U100", "mala"))
    End Sub

    <Fact>
    Sub SetupWritesTheAzureConnection()
        Try
            setup.setupConnection()
            Dim settings As New databaseSettings("")
            Assert.Equal(databaseSettings.SQLType.Azure, settings.DATABASE_TYPE)
            Assert.Equal("APIFirmas", settings.DATABASE_NAME)
            Assert.IsType(Of DALAzure)(DAL.DAL.defaultConnection("APIFirmas", ""))
        Finally
            For Each written In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "dalconfig*.txt")
                File.Delete(written)
            Next
        End Try
    End Sub

    <Fact>
    Sub FormModel()
        Dim question As New camposFormulario With {.pregunta = "¿Alergias?", .esRespuestaMultiple = True, .respuestaMultipleStr = "Sí$No"}
        Dim form As New formulario With {.idFormulario = 3, .campos = New List(Of camposFormulario) From {
            New camposFormulario With {.titulo = "Consentimiento"}, New camposFormulario With {.parrafo = "Texto"}, question}}
        Assert.Equal("Consentimiento", form.nombre)
        Assert.Equal(1, form.numeroPreguntas)
        Assert.Equal({"Sí", "No"}, question.respuestaMultiple.ToArray)
        Assert.Equal(md5Class.GetMd5Hash(question.ToString), question.idPregunta)
        Assert.Equal(md5Class.GetMd5Hash(form.ToString), form.md5)
        Dim changed As New formulario With {.campos = New List(Of camposFormulario) From {question}}
        Assert.NotEqual(form.formHash, changed.formHash)
        Assert.Equal("¿Alergias?", changed.nombre)
    End Sub

    <Fact>
    Sub RestHelperCallsAndDeserializes()
        Using listener As New Net.HttpListener
            listener.Prefixes.Add("http://127.0.0.1:8791/")
            listener.Start()
            Dim answer = Threading.Tasks.Task.Run(Sub()
                                                      Dim context = listener.GetContext()
                                                      Dim body = New StreamReader(context.Request.InputStream).ReadToEnd()
                                                      Dim json = "{""value"":""" & context.Request.HttpMethod & " " & context.Request.Headers("X-Clave") & " " & body & """,""success"":true,""errorMessage"":""""}"
                                                      Dim bytes = Text.Encoding.UTF8.GetBytes(json)
                                                      context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                                      context.Response.Close()
                                                  End Sub)
            Dim response = http.callRESTfunction("http://127.0.0.1:8791/ruta/", "POST", "a=1", {New postInfo With {.name = "X-Clave", .value = "v"}})
            answer.Wait()
            Dim parsed As VelbeZo.API.stringResponse = http.deserializeDictionary(GetType(VelbeZo.API.stringResponse), New Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(response))
            Assert.True(parsed.success)
            Assert.Equal("POST v a=1", parsed.value)
        End Using
        Assert.Equal("", http.callRESTfunction("http://127.0.0.1:1/", "GET"))
    End Sub

End Class
