Imports settingsCS
Imports VelbeZo

Public Class VelbeZoTests

    Public Sub New()
        server()
    End Sub

    <Fact>
    Sub UsageWindowShowsTheArgumentsAndAceptarEndsTheRun()
        ' The program's window first: the window of a form shown here stays mapped, with the same title, after its disposal.
        Dim folder = copyOfRunFolder()
        setAppSetting(Path.Combine(folder, "ETFirma API.exe.config"), "apiBaseURL", server.apiBaseURL)
        Try
            Dim program = startProgram(folder, "ETFirma API.exe", "")
            clickInWindow("Instrucciones", 0.5, 0.95)
            Assert.True(program.WaitForExit(60000))
            Assert.Equal(0, program.ExitCode)
        Finally
            killProgramsIn(folder)
        End Try

        Using usage As New intruccionesUso
            usage.Show()
            Dim text = control(Of TextBox)(usage, "TextBox1").Text
            Assert.StartsWith("Versión: 1.0.0.0", text)
            For Each argument In {"src=", "mode=free", "showloginwindow=true", "updatepath="}
                Assert.Contains(argument, text)
            Next
        End Using
    End Sub

    ''' <summary>False too while another program is still writing one of the files.</summary>
    Private Shared Function sameContent(ByVal path As String, ByVal other As String) As Boolean
        Try
            Return File.ReadAllBytes(path).SequenceEqual(File.ReadAllBytes(other))
        Catch ex As IOException
            Return False
        End Try
    End Function

    <Fact>
    Sub UpdatePathCopiesTheProgramOverThePath()
        Dim folder = copyOfRunFolder()
        Dim target = Path.Combine(newFolder(), "antiguo.exe")
        File.WriteAllText(target, "versión antigua")
        Try
            startProgram(folder, "ETFirma API.exe", """updatepath=" & target & """")
            pumpUntil(Function() sameContent(target, Path.Combine(folder, "ETFirma API.exe")))
        Finally
            killProgramsIn(folder)
        End Try
    End Sub

    <Fact>
    Sub LoginStoresTheTokenAndLogoutClearsIt()
        localSettings.token = ""
        Using login As New Login
            login.Show()
            control(Of TextBox)(login, "tbMail").Text = server.userMail
            control(Of TextBox)(login, "tbPassword").Text = "mala"
            control(Of Button)(login, "btnIniciarSesion").PerformClick()
            pumpUntil(Function() closeMessageBoxes() > 0)
            Assert.Equal("", localSettings.token)

            control(Of TextBox)(login, "tbPassword").Text = server.userPassword
            Dim button = control(Of Button)(login, "btnIniciarSesion")
            pumpUntil(Function() button.CanSelect)
            button.PerformClick()
            pumpUntil(Function() localSettings.token <> "")
            Assert.Contains(localSettings.token, server.validTokens)
            Assert.Equal(server.userMail, settingsHandler.defaultInLocalApplicationData.getValue("userName", ""))

            Dim opened As Boolean = False
            whenShown(Of manageTablets)(Sub(f)
                                            opened = True
                                            f.Close()
                                        End Sub)
            control(Of LinkLabel)(login, "lnkGestionar").Links(0).Visited = False
            GetType(Login).GetMethod("lnkGestionar_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(login, {Nothing, Nothing})
            Assert.True(opened)

            control(Of Button)(login, "btnLogOut").PerformClick()
            Assert.Equal("", localSettings.token)
            Assert.Equal("", localSettings.userName)
        End Using
    End Sub

    Private Shared Function samplePdf() As String
        Dim folder = newFolder()
        ' "&" in the name and an upper-case extension, as users' files have them.
        Dim path = IO.Path.Combine(folder, "Consentimiento & anexo.PDF")
        Using output = File.Create(path)
            Dim document As New iTextSharp.text.Document()
            iTextSharp.text.pdf.PdfWriter.GetInstance(document, output)
            document.Open()
            document.Add(New iTextSharp.text.Paragraph("Consentimiento informado"))
            document.Close()
        End Using
        Return path
    End Function

    <Fact>
    Sub SignsAPdfOnTheChosenTablet()
        logIn()
        Dim pdf = samplePdf()

        Using mode As New tipoFirma
            mode.Show()
            control(Of Button)(mode, "Button2").PerformClick()
            Assert.Equal("fixed", localSettings.signatureMode)
        End Using

        Using location As New chooseSignLocation(pdf)
            location.Show()
            Dim page = control(Of Panel)(location, "panelPagina")
            GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(page, {New MouseEventArgs(MouseButtons.Left, 1, page.Width \ 2, page.Height - 10, 0)})
            control(Of Button)(location, "btnAceptar").PerformClick()
            Assert.Equal(DialogResult.OK, location.DialogResult)
            Assert.EndsWith(",1", server.fixedCoordinates)
            Assert.InRange(CInt(server.fixedCoordinates.Split(","c)(1)), 1, 40)
        End Using

        Dim tabletName As String
        Using chooser As New selectTablet
            chooser.Show()
            Assert.Contains("Tableta 1", control(Of ListBox)(chooser, "lstTablets").Items.Cast(Of String))
            control(Of Button)(chooser, "btnAceptar").PerformClick()
            tabletName = chooser.tabletName
        End Using
        Assert.Equal("Tableta 1", tabletName)

        Dim upload As New uploadForm(New List(Of String) From {pdf}, tabletName)
        upload.Show()
        pumpUntil(Function() upload.IsDisposed)
        Dim original = File.ReadAllBytes(pdf)
        Assert.Equal(original, server.documents("Consentimiento & anexo.PDF|Tableta 1").bytes)

        Dim request As New requestSign(pdf, tabletName)
        request.Show()
        Dim signed = Path.Combine(Path.GetDirectoryName(pdf), "Consentimiento & anexo_signed.pdf")
        pumpUntil(Function() request.IsDisposed)
        Assert.Equal(original, File.ReadAllBytes(pdf))
        Dim text = pdfText(signed)
        Assert.Contains("Consentimiento informado", text)
        Assert.Contains("Firmado en Tableta 1", text)
    End Sub

    <Fact>
    Sub CancellingTheSignLocationReturnsCancel()
        Using location As New chooseSignLocation(samplePdf())
            location.Show()
            control(Of Button)(location, "btnCancelar").PerformClick()
            Assert.Equal(DialogResult.Cancel, location.DialogResult)
        End Using
    End Sub

    <Fact>
    Sub SignsAnXmlFormOnTheTablet()
        logIn()
        Dim xml = Path.Combine(newFolder(), "Formulario Ana.xml")
        File.WriteAllText(xml, "<formulario><titulo>Consentimiento de Ana</titulo><parrafo>Lea con atención.</parrafo>" &
                               "<pregunta tipo=""seleccionsimple""><texto>¿Acepta?</texto><multiple><item>Sí</item><item>No</item></multiple></pregunta></formulario>")
        Dim request As New requestSignForm(xml, "Tableta 1")
        request.Show()
        pumpUntil(Function() request.IsDisposed)
        Dim text = pdfText(Path.Combine(Path.GetDirectoryName(xml), "Formulario Ana_signed.pdf"))
        Assert.Contains("Consentimiento de Ana", text)
        Assert.Contains("¿Acepta?", text)
        Assert.Contains("Firmado en Tableta 1", text)
    End Sub

    <Fact>
    Sub ManagesTheUsersTablets()
        logIn()
        Using manager As New manageTablets
            manager.Show()
            Dim list = control(Of ListBox)(manager, "lstTablets")
            Dim name = control(Of TextBox)(manager, "txtNombre")
            list.ClearSelected()
            name.Text = "Tableta nueva"
            control(Of Button)(manager, "btnGuardar").PerformClick()
            Assert.Contains("Tableta nueva", server.tablets.Select(Function(t) t.tabletName))

            list.SelectedItem = "Tableta nueva"
            name.Text = "Tableta renombrada"
            control(Of Button)(manager, "btnGuardar").PerformClick()
            Assert.Contains("Tableta renombrada", list.Items.Cast(Of String))
            Assert.DoesNotContain("Tableta nueva", server.tablets.Select(Function(t) t.tabletName))

            list.ClearSelected()
            list.SelectedItem = "Tableta renombrada"
            control(Of Button)(manager, "btnEliminar").PerformClick()
            Assert.DoesNotContain("Tableta renombrada", server.tablets.Select(Function(t) t.tabletName))
            Assert.Equal("", name.Text)
            Assert.Contains("Tableta 1", list.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Sub NoUpdateWhenTheServerHasNoNewerVersion()
        server.updateVersion = "1.0.0.0"
        updateManager.checkUpdates()
        Assert.Empty(Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "update_*"))
    End Sub

    <Fact>
    Sub UpdatesItselfToANewerVersion()
        Dim folder = copyOfRunFolder()
        Dim exe = Path.Combine(folder, "ETFirma API.exe")
        Dim newer = Path.Combine(newFolder(), "ETFirma API.exe")
        File.WriteAllBytes(newer, File.ReadAllBytes(exe).Concat(Text.Encoding.ASCII.GetBytes("versión nueva")).ToArray)
        setAppSetting(exe & ".config", "apiBaseURL", server.apiBaseURL)
        server.updateFile = newer
        server.updateVersion = "9.9.9.9"
        Try
            startProgram(folder, "ETFirma API.exe", "")
            pumpUntil(Function() sameContent(exe, newer))
        Finally
            server.updateFile = ""
            server.updateVersion = "0.0.0.0"
            killProgramsIn(folder)
        End Try
    End Sub

End Class
