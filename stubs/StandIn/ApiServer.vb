Imports System.Web.Script.Serialization

''' <summary>
''' Stand-in for the signing API server with its tablet, and for the document server, on
''' 127.0.0.1. Everything it is sent is kept in memory. The tablet takes a committed document or
''' form at the first poll and hands it back signed at the next one.
''' </summary>
Partial Public Class ApiServer

    Public Class storedTablet
        Public Property idTablet As Integer
        Public Property userMail As String
        Public Property tabletName As String
    End Class

    Public Class storedDocument
        Public Property bytes As Byte()
        Public Property received As Boolean
        Public Property signed As Boolean
    End Class

    Public Class storedForm
        Public Property campos As List(Of Dictionary(Of String, Object))
        Public Property state As Integer
    End Class

    Private ReadOnly listener As New HttpListener
    Private ReadOnly json As New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}
    Private ReadOnly uploads As New Dictionary(Of String, MemoryStream)

    Public Property userMail As String = "usuario@ejemplo.com"
    Public Property userPassword As String = "secreto"
    Public ReadOnly Property validTokens As New List(Of String)
    Public ReadOnly Property tablets As New List(Of storedTablet)
    Public ReadOnly Property documents As New Dictionary(Of String, storedDocument)
    Public ReadOnly Property forms As New Dictionary(Of String, storedForm)
    Public Property fixedCoordinates As String = ""
    ''' <summary>The program offered as update, with its version; none when updateFile is "".</summary>
    Public Property updateFile As String = ""
    Public Property updateVersion As String = "0.0.0.0"
    ''' <summary>The document server's files, the newest first.</summary>
    Public ReadOnly Property files As New List(Of Model.API.gdFileInfo)
    Public ReadOnly Property smartCollections As List(Of Dictionary(Of String, Object))
        Get
            Return table("smartCollections")
        End Get
    End Property
    Public ReadOnly Property timestamps As New TimestampAuthority

    Public ReadOnly Property baseURL As String
    Public ReadOnly Property apiBaseURL As String
        Get
            Return baseURL & "api/"
        End Get
    End Property
    Public ReadOnly Property documentServerBaseURL As String
        Get
            Return baseURL & "garrito/"
        End Get
    End Property
    Public ReadOnly Property crlURL As String
        Get
            Return baseURL & "crl"
        End Get
    End Property
    Public ReadOnly Property tsaURL As String
        Get
            Return baseURL & "tsa"
        End Get
    End Property

    Public Sub New(ByVal port As Integer)
        baseURL = "http://127.0.0.1:" & port.ToString & "/"
        listener.Prefixes.Add(baseURL)
    End Sub

    Public Sub addTablet(ByVal name As String)
        SyncLock tablets
            tablets.Add(New storedTablet With {.idTablet = If(tablets.Count = 0, 1, tablets.Max(Function(t) t.idTablet) + 1), .userMail = userMail, .tabletName = name})
        End SyncLock
    End Sub

    Public Sub Start()
        listener.Start()
        Dim t As New Thread(Sub()
                                While listener.IsListening
                                    Try
                                        Dim context = listener.GetContext()
                                        ThreadPool.QueueUserWorkItem(Sub() handle(context))
                                    Catch ex As Exception
                                    End Try
                                End While
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>
    ''' Logs the user in to the document server as its desktop programs do, writing the session
    ''' to their common store (ETBox).
    ''' </summary>
    Public Sub writeDocumentServerSession()
        Dim token As String = Guid.NewGuid.ToString
        validTokens.Add(token)
        Dim store = settingsCS.settingsHandler.defaultInCommonApplicationDataFromETBox("")
        store.setValue("token", token)
        store.setValue("computerId", "stand-in")
        store.setValue("userName", userMail)
        store.setValue("OTLK_selectedCompanyId", "1")
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub handle(ByVal context As HttpListenerContext)
        Dim request = context.Request
        Dim data As Byte()
        Using copy As New MemoryStream
            request.InputStream.CopyTo(copy)
            data = copy.ToArray
        End Using
        Dim body As String = Text.Encoding.UTF8.GetString(data)
        Dim path As String = request.Url.AbsolutePath.Trim("/"c)
        Dim query = request.QueryString
        Dim result As Object
        Try
            SyncLock Me
                If path.StartsWith("api/") Then
                    result = api(path.Substring(4), query, body)
                ElseIf path.StartsWith("garrito/") Then
                    result = documentServer(path.Substring(8).Split("/"c), query, body)
                ElseIf path = "crl" Then
                    result = timestamps.crl
                ElseIf path = "tsa" Then
                    result = timestamps.respond(data)
                ElseIf path.StartsWith("soap") Then
                    result = soap(body)
                Else
                    result = Nothing
                End If
            End SyncLock
        Catch ex As Exception
            result = New With {.success = False, .errorMessage = ex.Message}
        End Try
        Dim bytes As Byte()
        If result Is Nothing Then
            context.Response.StatusCode = 404
            bytes = New Byte() {}
        ElseIf TypeOf result Is Xml.Linq.XDocument Then
            bytes = Text.Encoding.UTF8.GetBytes(result.ToString)
            context.Response.ContentType = "text/xml; charset=utf-8"
        ElseIf TypeOf result Is Byte() Then
            bytes = result
            context.Response.ContentType = "application/octet-stream"
        Else
            bytes = Text.Encoding.UTF8.GetBytes(json.Serialize(result))
            context.Response.ContentType = "application/json"
        End If
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Function ok() As Object
        Return New With {.success = True, .errorMessage = ""}
    End Function

    Private Function fail(ByVal message As String) As Object
        Return New With {.success = False, .errorMessage = message}
    End Function

    ''' <summary>Appends a chunk, sent raw as base64chunk=..., and returns the upload's id.</summary>
    Private Function chunk(ByVal uploadId As String, ByVal body As String) As Object
        If uploadId = "" Then
            uploadId = Guid.NewGuid.ToString("N")
            uploads(uploadId) = New MemoryStream
        End If
        Dim data = Convert.FromBase64String(body.Substring(body.IndexOf("=") + 1))
        uploads(uploadId).Write(data, 0, data.Length)
        Return New With {.upload_id = uploadId, .success = True, .errorMessage = ""}
    End Function

    ''' <summary>The signing API server's routes, below api/.</summary>
    Private Function api(ByVal path As String, ByVal query As Specialized.NameValueCollection, ByVal body As String) As Object
        Dim open = openAdministration(path, query)
        If open IsNot Nothing Then Return open

        If path = "update/latest" Then
            If updateFile = "" Then Return New With {.name = "", .downloadUrl = "", .version = updateVersion, .md5 = "", .changelog = ""}
            Return New With {.name = IO.Path.GetFileName(updateFile), .downloadUrl = apiBaseURL & "update/file", .version = updateVersion, .md5 = settingsCS.md5Class.GetFileMD5(updateFile), .changelog = "Versión " & updateVersion}
        End If
        If path = "update/file" Then Return File.ReadAllBytes(updateFile)
        ' Model's http has one address, so Model.API's document-server calls come here too.
        If {"users", "login", "chat", "collections", "download", "fileActions", "filePermissions", "groups", "metadata", "platformpreferences"}.Contains(path.Split("/"c)(0)) Then Return documentServer(path.Split("/"c), query, body)

        If Not validTokens.Contains(query("token")) Then Return fail("Token no válido")
        Dim tabletName As String = query("tabletName")
        Select Case path
            Case "Login/token"
                Return New With {.token = New With {.token = query("token"), .userId = userMail}, .success = True, .errorMessage = ""}
            Case "upload/chunkUpload"
                Return chunk(query("upload_id"), body)
            Case "upload/commitChunkedUpload"
                documents(query("name") & "|" & tabletName) = New storedDocument With {.bytes = uploads(query("upload_id")).ToArray}
                Return ok()
            Case "signProcess/documentReceived", "signProcess/documentSigned"
                Dim key As String = query("documentName") & "|" & tabletName
                If Not documents.ContainsKey(key) Then Return fail("El documento no está en la tableta")
                If path.EndsWith("Received") Then
                    documents(key).received = True
                ElseIf documents(key).received Then
                    documents(key).signed = True
                End If
                Return If(path.EndsWith("Received") OrElse documents(key).signed, ok(), fail("Pendiente de firma"))
            Case "pprivate/downloadDocument/signed"
                Dim document As storedDocument = Nothing
                If Not documents.TryGetValue(query("name") & "|" & tabletName, document) OrElse Not document.signed Then Return Nothing
                Return signedCopy(document.bytes, tabletName)
            Case "pprivate/Tablets"
                Return New With {.tablets = tablets.Select(Function(t) New With {t.idTablet, t.userMail, t.tabletName, .active = True}), .success = True, .errorMessage = ""}
            Case "pprivate/Tablets/add/new"
                Dim existing = tablets.Find(Function(t) t.tabletName = query("oldTabletName"))
                If existing IsNot Nothing Then existing.tabletName = tabletName Else addTablet(tabletName)
                Return ok()
            Case "pprivate/pdfmetadata/setcoordinates"
                fixedCoordinates = query("x") & "," & query("y") & "," & query("page")
                Return ok()
            Case "upload/formUpload"
                forms(query("token")) = New storedForm With {.campos = CType(postedValue(body), Object()).Cast(Of Dictionary(Of String, Object)).ToList}
                Return ok()
            Case "pprivate/checkFormPendingSign"
                Dim form As storedForm = Nothing
                If Not forms.TryGetValue(query("token"), form) Then Return fail("No hay formularios pendientes")
                form.state = Math.Min(form.state + 1, 2)
                Return New With {.userForm = New With {.recibido = True, .enviado = form.state = 2}, .success = True, .errorMessage = ""}
            Case "pprivate/downloadForm"
                Dim form As storedForm = Nothing
                If Not forms.TryGetValue(query("token"), form) OrElse form.state < 2 Then Return Nothing
                Return signedCopy(File.ReadAllBytes(formPdf(form)), tabletName)
        End Select
        If path.StartsWith("pprivate/Tablets/remove/") Then
            Dim ids = path.Substring("pprivate/Tablets/remove/".Length).Split(","c)
            tablets.RemoveAll(Function(t) ids.Contains(t.idTablet.ToString))
            Return ok()
        End If
        Return administration(path.Split("/"c), query, body)
    End Function

    ''' <summary>What the tablet sends back: the document with the signer's mark on its last page.</summary>
    Private Function signedCopy(ByVal pdf As Byte(), ByVal tabletName As String) As Byte()
        Using output As New MemoryStream
            Dim reader As New iTextSharp.text.pdf.PdfReader(pdf)
            Dim stamper As New iTextSharp.text.pdf.PdfStamper(reader, output)
            Dim content = stamper.GetOverContent(reader.NumberOfPages)
            content.BeginText()
            content.SetFontAndSize(iTextSharp.text.pdf.BaseFont.CreateFont(), 10)
            content.SetTextMatrix(40, 40)
            content.ShowText("Firmado en " & tabletName)
            content.EndText()
            stamper.Close()
            reader.Close()
            Return output.ToArray
        End Using
    End Function

    ''' <summary>The uploaded form laid out as a PDF by Model's formulariosPacienteBrain.</summary>
    Private Function formPdf(ByVal form As storedForm) As String
        Dim campos As New List(Of camposFormulario)
        For Each campo In form.campos
            Dim field As New camposFormulario
            For Each key In campo.Keys
                If campo(key) IsNot Nothing Then CallByName(field, key, CallType.Set, campo(key))
            Next
            campos.Add(field)
        Next
        Dim patientForm As New formulariosPacienteObj With {.formulario = New formulario With {.campos = campos}}
        Return New formulariosPacienteBrain().createFormPDF(patientForm)
    End Function

End Class
