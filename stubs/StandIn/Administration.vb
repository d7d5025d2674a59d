''' <summary>
''' The API server's administration and tablet routes: companies, distributors, signature counts,
''' signed-document hashes and what the tablet asks for. The first company is the server's user's;
''' the first distributor, distribuidor@ejemplo.com, shares the user's password.
''' </summary>
Partial Public Class ApiServer

    Public Class storedCompany
        Public Property idCompany As Integer
        Public Property name As String
        Public Property mail As String
        Public Property contactMails As String
        Public Property CIF As String
        Public Property idDistributor As Integer
        Public Property password As String
        Public Property licenceMode As Integer
        Public Property licenceTabletLimit As Integer
        Public Property licenceSignatureLimitPerMonth As Integer
        Public Property demoModeStart As Date
    End Class

    Public Class storedDistributor
        Public Property idDistributor As Integer
        Public Property name As String
        Public Property mail As String
        Public Property contactMails As String
        Public Property CIF As String
        Public Property password As String
        Public Property parentDistributor As Integer
        Public Property logoBase64 As String
        Public Property enabled As Boolean = True
    End Class

    Public Const demoDays As Integer = 30
    Private ReadOnly apiCompanies As New List(Of storedCompany)
    Private ReadOnly distributors As New List(Of storedDistributor)
    ''' <summary>Each signature made on a tablet, by company and date.</summary>
    Public ReadOnly Property signatures As New List(Of KeyValuePair(Of Integer, Date))
    ''' <summary>The hash of each signed original, with who signed it and when.</summary>
    Private ReadOnly signedHashes As New Dictionary(Of String, KeyValuePair(Of String, Date))

    Private Function companyList() As List(Of storedCompany)
        If apiCompanies.Count = 0 Then apiCompanies.Add(New storedCompany With {.idCompany = 1, .name = "Empresa", .mail = userMail, .idDistributor = 1, .licenceMode = 1, .licenceTabletLimit = 5, .licenceSignatureLimitPerMonth = 1000})
        If distributors.Count = 0 Then distributors.Add(New storedDistributor With {.idDistributor = 1, .name = "Distribuidor", .mail = "distribuidor@ejemplo.com"})
        Return apiCompanies
    End Function

    Private Function passwordOf(ByVal company As storedCompany) As String
        Return If(company.idCompany = 1, userPassword, company.password)
    End Function

    Private Function passwordOf(ByVal distributor As storedDistributor) As String
        Return If(distributor.idDistributor = 1, userPassword, distributor.password)
    End Function

    ''' <summary>A token for the company or distributor with that mail and password; Nothing if none.</summary>
    Private Function apiLogin(ByVal mail As String, ByVal password As String, ByVal asDistributor As Boolean) As String
        Dim company = companyList().Find(Function(c) c.mail = mail AndAlso passwordOf(c) = password)
        Dim distributor = distributors.Find(Function(d) d.mail = mail AndAlso passwordOf(d) = password AndAlso d.enabled)
        If If(asDistributor, CObj(distributor), company) Is Nothing Then Return Nothing
        Return newToken(mail)
    End Function

    Private Function tokenCompany(ByVal token As String) As storedCompany
        Dim mail As String = If(tokenUsers.ContainsKey(token), tokenUsers(token), userMail)
        Return companyList().Find(Function(c) c.mail = mail)
    End Function

    Private Function tokenDistributor(ByVal token As String) As storedDistributor
        companyList()
        Return distributors.Find(Function(d) tokenUsers.ContainsKey(token) AndAlso d.mail = tokenUsers(token))
    End Function

    ''' <summary>The distributor and every distributor below it.</summary>
    Private Function branch(ByVal top As storedDistributor) As List(Of storedDistributor)
        Dim found As New List(Of storedDistributor) From {top}
        For Each child In distributors.Where(Function(d) d.parentDistributor = top.idDistributor)
            found.AddRange(branch(child))
        Next
        Return found
    End Function

    Private Function companyJson(ByVal c As storedCompany) As Object
        Dim daysLeft As Integer = If(c.licenceMode = 0, demoDays - CInt((Now - c.demoModeStart).TotalDays), 0)
        Return New With {c.idCompany, c.name, c.mail, c.contactMails, c.CIF, c.idDistributor, .options = New With {c.licenceMode, c.licenceTabletLimit, c.licenceSignatureLimitPerMonth, c.demoModeStart, .demoModeDaysRemaining = daysLeft, .demoModeExpired = c.licenceMode = 0 AndAlso daysLeft <= 0, .licenceIsValid = c.licenceMode <> 0 OrElse daysLeft > 0}}
    End Function

    Private Function distributorJson(ByVal d As storedDistributor) As Object
        Return New With {d.idDistributor, d.name, d.mail, d.contactMails, d.CIF, d.parentDistributor, d.logoBase64, d.enabled, .Companies = companyList().Where(Function(c) c.idDistributor = d.idDistributor).Select(Function(c) companyJson(c)).ToList, .childDistributors = distributors.Where(Function(x) x.parentDistributor = d.idDistributor).Select(Function(x) New With {x.idDistributor, x.name, x.mail}).ToList}
    End Function

    Private Function counts(ByVal companyIds As IEnumerable(Of Integer), ByVal year As String) As Object
        Dim made = signatures.Where(Function(s) companyIds.Contains(s.Key)).ToList
        If year Is Nothing Then Return reply("value", made.Count)
        Return reply("value", Enumerable.Range(1, 12).Select(Function(m) made.Where(Function(s) s.Value.Year.ToString = year AndAlso s.Value.Month = m).Count).ToList)
    End Function

    Private Function pdfMetadata(ByVal pdf As Byte()) As Object
        Dim reader As New iTextSharp.text.pdf.PdfReader(pdf)
        Dim size = reader.GetPageSize(1)
        Dim fixedAt = (fixedCoordinates & ",,").Split(","c)
        Return New With {.numPages = reader.NumberOfPages, .width = CInt(size.Width), .height = CInt(size.Height), .hasFixedCoordinates = fixedCoordinates <> "", .fixedX = CInt(Val(fixedAt(0))), .fixedY = CInt(Val(fixedAt(1))), .fixedPage = CInt(Val(fixedAt(2))), .success = True, .errorMessage = ""}
    End Function

    ''' <summary>The routes that need no token.</summary>
    Private Function openAdministration(ByVal path As String, ByVal query As Specialized.NameValueCollection) As Object
        Select Case path
            Case "Login/request", "Login/request/distributor"
                Dim token As String = apiLogin(query("mail"), query("password"), path.EndsWith("distributor"))
                Return If(token Is Nothing, fail("Usuario o contraseña incorrectos"), reply("value", token))
            Case "Login/recoverpassword"
                If Not companyList().Exists(Function(c) c.mail = query("mail")) AndAlso Not distributors.Exists(Function(d) d.mail = query("mail")) Then Return fail("Usuario desconocido")
                Return sendMail(query("mail"), "Recuperar contraseña")
            Case "Companies/Companies/addDemo"
                If companyList().Exists(Function(c) c.mail = query("mail")) Then Return fail("El correo ya está en uso")
                apiCompanies.Add(New storedCompany With {.idCompany = apiCompanies.Max(Function(c) c.idCompany) + 1, .name = query("name"), .mail = query("mail"), .password = query("password"), .idDistributor = CInt(If(Val(query("optionalDistributorId")) = 0, 1, Val(query("optionalDistributorId")))), .licenceMode = 0, .demoModeStart = Now, .licenceTabletLimit = 1, .licenceSignatureLimitPerMonth = 50})
                Return ok()
        End Select
        Return Nothing
    End Function

    ''' <summary>The routes behind the token.</summary>
    Private Function administration(ByVal segments As String(), ByVal query As Specialized.NameValueCollection, ByVal body As String) As Object
        Dim path As String = String.Join("/", segments.Take(3))
        Dim id As String = If(segments.Length > 3, segments(3), If(segments.Length > 2, segments(2), ""))
        Dim distributor = tokenDistributor(query("token"))
        Dim tabletName As String = query("tabletName")
        Dim mine = If(distributor Is Nothing, New List(Of storedCompany), companyList().Where(Function(c) branch(distributor).Exists(Function(d) d.idDistributor = c.idDistributor)).ToList)
        Select Case path
            Case "Companies/Company"
                Dim company = tokenCompany(query("token"))
                Return If(company Is Nothing, fail("Sin empresa"), reply("company", companyJson(company)))
            Case "Companies/Company/" & id
                Dim company = mine.Find(Function(c) c.idCompany.ToString = id)
                Return If(company Is Nothing, fail("Empresa desconocida"), reply("company", companyJson(company)))
            Case "Companies/Companies/emailcheck"
                Return If(companyList().Exists(Function(c) c.mail = query("email")) OrElse distributors.Exists(Function(d) d.mail = query("email")), fail("El correo ya está en uso"), ok())
            Case "Companies/Companies/add"
                If distributor Is Nothing Then Return fail("Solo un distribuidor puede dar de alta empresas")
                If companyList().Exists(Function(c) c.mail = query("mail")) Then Return fail("El correo ya está en uso")
                apiCompanies.Add(New storedCompany With {.idCompany = apiCompanies.Max(Function(c) c.idCompany) + 1, .idDistributor = CInt(If(Val(query("idDistributor")) = 0, distributor.idDistributor, Val(query("idDistributor"))))})
                segments = {"", "", "add", apiCompanies.Last.idCompany.ToString}

                mine.Add(apiCompanies.Last)
                id = segments(3)
                path = "Companies/Companies/update"
        End Select
        Select Case path
            Case "Companies/Companies/update", "Companies/Companies/remove"
                Dim company = mine.Find(Function(c) c.idCompany.ToString = id)
                If company Is Nothing Then Return fail("Empresa desconocida")
                If path.EndsWith("remove") Then apiCompanies.Remove(company) : Return ok()
                company.name = query("name") : company.mail = query("mail") : company.contactMails = query("contactMails") : company.CIF = query("CIF")
                If Not String.IsNullOrEmpty(query("password")) Then company.password = query("password")
                company.licenceMode = CInt(Val(query("licenceMode"))) : company.licenceTabletLimit = CInt(Val(query("licenceTabletLimit"))) : company.licenceSignatureLimitPerMonth = CInt(Val(query("licenceSignatureLimitPerMonth")))
                Return If(segments(2) = "add", ok(), CObj(reply("company", companyJson(company))))
            Case "Companies/Companies/currentMonthSignatureCount", "Companies/Companies/totalSignatureCount", "Companies/Companies/yearlySignatureCount"
                Dim company = If(tokenCompany(query("token")), mine.Find(Function(c) c.idCompany.ToString = id))
                If company Is Nothing OrElse company.idCompany.ToString <> id AndAlso Not mine.Contains(company) Then Return fail("Empresa desconocida")
                If path.Contains("currentMonth") Then Return reply("value", signatures.Where(Function(s) s.Key = company.idCompany AndAlso s.Value.ToString("yyyyMM") = Now.ToString("yyyyMM")).Count)
                Return counts({company.idCompany}, If(path.Contains("yearly"), query("year"), Nothing))
        End Select
        If segments(0) = "Distributors" Then
            If distributor Is Nothing Then Return fail("Solo para distribuidores")
            Dim below = branch(distributor)
            Dim target = below.Find(Function(d) d.idDistributor.ToString = id)
            Select Case segments(1)
                Case "distributor"
                    Return reply("distributor", distributorJson(distributor))
                Case "getchild"
                    Return reply("distributors", below.Skip(1).Select(Function(d) distributorJson(d)).ToList)
                Case "search"
                    Return reply("distributors", below.Where(Function(d) d.name.ToLower.Contains((If(query("name"), "")).ToLower) AndAlso d.mail.Contains(If(query("mail"), ""))).Select(Function(d) distributorJson(d)).ToList)
                Case "add"
                    If companyList().Exists(Function(c) c.mail = query("mail")) OrElse distributors.Exists(Function(d) d.mail = query("mail")) Then Return fail("El correo ya está en uso")
                    Dim parent As Integer = CInt(Val(query("parentDistributorId")))
                    distributors.Add(New storedDistributor With {.idDistributor = distributors.Max(Function(d) d.idDistributor) + 1, .name = query("name"), .mail = query("mail"), .contactMails = query("contactMails"), .CIF = query("CIF"), .password = query("password"), .parentDistributor = If(below.Exists(Function(d) d.idDistributor = parent), parent, distributor.idDistributor), .logoBase64 = query("logoBase64")})
                    Return ok()
                Case "remove"
                    Dim removed = below.Skip(1).Where(Function(d) id.Split(","c).Contains(d.idDistributor.ToString)).ToList
                    removed.ForEach(Sub(d) distributors.Remove(d))
                    Return If(removed.Count = 0, fail("Distribuidor desconocido"), ok())
            End Select
            If target Is Nothing Then Return fail("Distribuidor desconocido")
            Select Case segments(1)
                Case "update"
                    target.name = query("name") : target.CIF = query("CIF") : target.mail = query("mail") : target.contactMails = query("contactMails") : target.logoBase64 = query("logoBase64")
                    target.enabled = query("enabled") <> "false"
                    If Not String.IsNullOrEmpty(query("password")) Then target.password = query("password")
                    Return reply("distributor", distributorJson(target))
                Case "yearlySignatureCount", "totalSignatureCount"
                    Dim ids = branch(target).Select(Function(d) d.idDistributor).ToList
                    Return counts(companyList().Where(Function(c) ids.Contains(c.idDistributor)).Select(Function(c) c.idCompany), If(segments(1).StartsWith("yearly"), query("year"), Nothing))
            End Select
        End If

        ' The tablet's side of signing.
        Dim document As storedDocument = Nothing
        documents.TryGetValue(query("name") & "|" & tabletName, document)
        Dim form As storedForm = Nothing
        forms.TryGetValue(query("token"), form)
        Select Case path
            Case "pprivate/checkDocumentPendingSign"
                Dim pending = documents.FirstOrDefault(Function(d) d.Key.EndsWith("|" & tabletName) AndAlso Not d.Value.signed)
                If pending.Value Is Nothing Then Return fail("No hay documentos pendientes")
                pending.Value.received = True
                Return reply("value", pending.Key.Substring(0, pending.Key.Length - tabletName.Length - 1))
            Case "pprivate/pdfmetadata"
                Return If(document Is Nothing, fail("El documento no está en la tableta"), pdfMetadata(document.bytes))
            Case "pprivate/formpdfmetadata"
                Return If(form Is Nothing, fail("No hay formularios pendientes"), pdfMetadata(File.ReadAllBytes(formPdf(form))))
            Case "pprivate/downloadDocument"
                Return If(document Is Nothing, Nothing, document.bytes)
            Case "pprivate/cancel"
                Return If(documents.Remove(query("name") & "|" & tabletName), ok(), fail("El documento no está en la tableta"))
            Case "pprivate/signDocument", "pprivate/signForm"
                If If(path.EndsWith("Form"), CObj(form), document) Is Nothing Then Return fail("Nada que firmar")
                If path.EndsWith("Form") Then form.state = 2 Else document.received = True : document.signed = True
                Dim company = tokenCompany(query("token"))
                signatures.Add(New KeyValuePair(Of Integer, Date)(If(company Is Nothing, 0, company.idCompany), Now))
                If document IsNot Nothing AndAlso Not path.EndsWith("Form") Then signedHashes(settingsCS.md5Class.GetMd5Hash(Convert.ToBase64String(document.bytes))) = New KeyValuePair(Of String, Date)(tokenUsers.FirstOrDefault(Function(t) t.Key = query("token")).Value, Now)
                Return ok()
            Case "pprivate/checkSignedDocumentHash"
                If Not signedHashes.ContainsKey(If(query("hash"), "")) Then Return fail("Documento no firmado")
                Dim signed = signedHashes(query("hash"))
                Dim answer = reply("hashObject", New With {.OriginalDocumentHash = query("hash"), .userId = signed.Key, .SignatureDate = signed.Value})
                answer("strDate") = signed.Value.ToString("dd/MM/yyyy HH:mm")
                Return answer
            Case "pprivate/checkSignedDocumentHashes"
                Dim unknown = (If(query("hashesSeparatedByComma"), "")).Split(","c).Where(Function(h) Not signedHashes.ContainsKey(h)).ToList
                Return If(unknown.Count = 0, ok(), fail("Sin firmar: " & String.Join(",", unknown)))
            Case "upload/commitFromURL"
                Dim data = New WebClient().DownloadData(Text.Encoding.UTF8.GetString(Convert.FromBase64String(query("b64_url"))))
                documents(query("name") & "|" & tabletName) = New storedDocument With {.bytes = data}
                Return ok()
            Case "upload/updateForm"
                If form Is Nothing Then Return fail("No hay formularios pendientes")
                form.campos = CType(postedValue(body), Object()).Cast(Of Dictionary(Of String, Object)).ToList
                Return ok()
        End Select
        Return Nothing
    End Function

End Class
