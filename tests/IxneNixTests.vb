Imports IxneNix

Public Class IxneNixTests

    Public Sub New()
        server()
    End Sub

    ''' <summary>
    ''' The signing program beside the tests, pointed at the stand-in and logged in, with the
    ''' Ghostscript stand-in where the code looks for it.
    ''' </summary>
    Private Shared Sub prepareSigningProgram()
        logIn()
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        setAppSetting(Path.Combine(folder, "ETFirma API.exe.config"), "apiBaseURL", server.apiBaseURL)
        Environment.CurrentDirectory = folder
        Assert.True(File.Exists("/gs/gs9.22/bin/gswin32c.exe"), "The Ghostscript stand-in must be installed at /gs/gs9.22/bin (README, .ci/run).")
        Process.Start("ln", "-sf /gs/gs9.22/bin/gswin32c.exe ""\gs\gs9.22\bin\gswin32c.exe""").WaitForExit()
    End Sub

    <Fact>
    Sub StartsTheUpdaterThenStaysInTheTray()
        Dim folder = copyOfRunFolder()
        Dim withoutUpdater = copyOfRunFolder()
        File.Delete(Path.Combine(withoutUpdater, "ETPrinterUpdaterUI.exe"))
        Try
            Dim tray = startProgram(folder, "IxneNix.exe", "")
            Dim failing = startProgram(withoutUpdater, "IxneNix.exe", "")
            Assert.True(failing.WaitForExit(30000))
            Assert.False(tray.WaitForExit(5000))
        Finally
            killProgramsIn(folder)
            killProgramsIn(withoutUpdater)
        End Try
    End Sub

    <Fact>
    Sub PrintJobIsSignedAndOfferedToKeep()
        prepareSigningProgram()
        Dim printFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/IxneNix/Files"
        Directory.CreateDirectory(printFolder)
        For Each old In Directory.GetFiles(printFolder)
            File.Delete(old)
        Next
        File.WriteAllText(Path.Combine(printFolder, "factura.ps"), "%!PS" & vbLf & "/Helvetica findfont 14 scalefont setfont 72 720 moveto (Factura impresa) show showpage" & vbLf)
        Dim offered As String = Nothing
        whenShown(Of saveSignedDocument)(Sub(f)
                                             offered = f.signedPdfPath
                                             f.Close()
                                         End Sub)
        meanwhile(Sub()
                      clickInWindow("Tipo de firma", 0.5, 0.18)
                      clickInWindow("Seleccionar tableta", 0.53, 0.89)
                  End Sub)
        Dim brain As New printerBrain
        brain.check()
        Assert.NotNull(offered)
        Assert.EndsWith("factura_signed.pdf", offered)
        Dim text = pdfText(Path.Combine(printFolder, "factura_signed.pdf"))
        Assert.Contains("Factura impresa", text)
        Assert.Contains("Firmado en Tableta 1", text)
    End Sub

    <Fact>
    Sub TrayMenuOpensItsWindowsAndPrograms()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim tray As New start()
        Dim items = tray.menu.Items.Cast(Of ToolStripItem).Where(Function(i) Not String.IsNullOrEmpty(i.Text)).ToDictionary(Function(i) i.Text)
        Assert.True(tray.timerCheckPrinterDocuments.Enabled)
        Assert.Equal(4000, tray.timerCheckPrinterDocuments.Interval)
        Assert.True(tray.icon.Visible)
        Try
            Dim boxes = closeMessageBoxesSoon()
            items("Acerca de").PerformClick()
            boxes.Stop()

            items("Formularios").PerformClick()
            Assert.Single(Application.OpenForms.OfType(Of formularios))
            Application.OpenForms.OfType(Of formularios).Single.Close()

            items("Opciones").PerformClick()
            items("Buscar actualizaciones").PerformClick()
            pumpUntil(Function() isRunning("ETFirma API.exe showloginwindow=true") AndAlso isRunning("ETPrinterUpdaterUI.exe /feedback"), 20)

            ' A click on the icon, as Mono's NotifyIcon raises it: MouseUp, then Click with plain EventArgs, then MouseClick.
            For Each button In {MouseButtons.Left, MouseButtons.Right}
                GetType(NotifyIcon).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tray.icon, {New MouseEventArgs(button, 1, 0, 0, 0)})
                pumpUntil(Function() tray.menu.Visible, 10)
                tray.menu.Close()
            Next
        Finally
            tray.timerCheckPrinterDocuments.Dispose()
            tray.icon.Dispose()
            Process.Start("pkill", "-f showloginwindow=true").WaitForExit()
            Process.Start("pkill", "-f ETPrinterUpdaterUI").WaitForExit()
        End Try
    End Sub

    <Fact>
    Sub GeneratesAFormFromATemplateAndSignsIt()
        prepareSigningProgram()
        File.WriteAllText(IxneNix.localSettings.rutaCarpetaFormularios & "Consentimiento.xml",
                          "<formulario><titulo>Consentimiento de [NOMBRE]</titulo><parrafo>Fecha: [FECHA]</parrafo>" &
                          "<pregunta tipo=""texto""><texto>Observaciones</texto></pregunta></formulario>", Text.Encoding.Default)
        Dim dialog As alertViewForm = Nothing
        whenShown(Of alertViewForm)(Sub(f)
                                        dialog = f
                                        f.textBoxes.Single(Function(t) t.Name = "NOMBRE").Text = "Ana"
                                        Dim accept = control(Of Button)(f, "btnAccept")
                                        Dim button = f.RectangleToClient(accept.RectangleToScreen(accept.ClientRectangle))
                                        meanwhile(Sub()
                                                      clickInWindow("Variables", (button.X + button.Width / 2) / f.ClientSize.Width, (button.Y + button.Height / 2) / f.ClientSize.Height)
                                                      clickInWindow("Seleccionar tableta", 0.53, 0.89)
                                                  End Sub)
                                    End Sub)
        ' Closes each offer to save the signed form; a dialog still open 30 s after the first offer stayed open.
        Dim offers As New List(Of String)
        Dim firstOffer As Date
        Dim stayedOpen = False
        Dim watch As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler watch.Tick, Sub()
                                   For Each save In Application.OpenForms.OfType(Of saveSignedDocument).Where(Function(f) f.Visible).ToList
                                       If offers.Count = 0 Then firstOffer = Now
                                       offers.Add(save.signedPdfPath)
                                       save.Close()
                                   Next
                                   If offers.Count > 0 AndAlso dialog.Visible AndAlso Now > firstOffer.AddSeconds(30) Then
                                       stayedOpen = True
                                       dialog.Close()
                                   End If
                               End Sub
        watch.Start()
        Using forms As New formularios
            forms.Show()
            Dim tree = control(Of TreeView)(forms, "TreeView1")
            tree.SelectedNode = tree.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Consentimiento")
            control(Of Button)(forms, "btnGenerar").PerformClick()
        End Using
        watch.Stop()
        Assert.False(stayedOpen, "The Variables dialog stayed open after one click on Aceptar.")
        Dim offered = Assert.Single(offers)
        Dim created = IxneNix.localSettings.rutaCarpetaFormulariosCreados & "Formulario Ana.xml"
        Assert.Contains("Consentimiento de Ana", File.ReadAllText(created, Text.Encoding.Default))
        Assert.Contains(Now.ToShortDateString, File.ReadAllText(created, Text.Encoding.Default))
        Assert.Equal(created.Replace(".xml", "_signed.pdf"), offered)
        Assert.Contains("Consentimiento de Ana", pdfText(offered))
    End Sub

    Private Shared Function documentToKeep() As String
        Dim path = IO.Path.Combine(newFolder(), "firmado_" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".pdf")
        File.WriteAllText(path, "%PDF-1.4 documento firmado")
        Return path
    End Function

    <Fact>
    Sub SavesTheSignedDocumentWhereTheUserChoosesOrInTheDocumentServer()
        Dim signed = documentToKeep()
        Dim copy = IO.Path.Combine(newFolder(), "copia.pdf")
        Using keep As New saveSignedDocument(signed)
            keep.saveTo(copy)
        End Using
        Assert.Equal(File.ReadAllBytes(signed), File.ReadAllBytes(copy))

        Dim boxes = closeMessageBoxesSoon()
        Using keep As New saveSignedDocument(signed)
            keep.Show()
            control(Of Button)(keep, "btnDocumental").PerformClick()
        End Using
        boxes.Stop()
        Assert.Contains(server.files, Function(f) f.name = IO.Path.GetFileName(signed))
    End Sub

    <Fact>
    Sub UploadsTagsAndCollectsTheDocuments()
        Dim boxes = closeMessageBoxesSoon()
        For Each i In {1, 2}
            Dim document = documentToKeep()
            Dim upload As New uploadForm(New List(Of String) From {document})
            upload.Show()
            pumpUntil(Function() upload.IsDisposed)
            Assert.False(File.Exists(document))
            Dim stored = server.files.First
            Assert.Equal(IO.Path.GetFileName(document), stored.name)
            Assert.Equal({"ETPrinter", server.userMail}, {stored.tag1, stored.tag2})
        Next
        Dim empty = IO.Path.Combine(newFolder(), "vacio.pdf")
        File.WriteAllBytes(empty, {})
        Dim emptyUpload As New uploadForm(New List(Of String) From {empty})
        emptyUpload.Show()
        pumpUntil(Function() emptyUpload.IsDisposed)
        Assert.Equal("vacio.pdf", server.files.First.name)

        ' A session the server refuses: the upload fails, the file stays and only the error is told.
        Dim shown As New HashSet(Of Form)
        Dim watch As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler watch.Tick, Sub() shown.UnionWith(Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name.Contains("MessageBox")))
        watch.Start()
        settingsCS.settingsHandler.defaultInCommonApplicationDataFromETBox("").setValue("token", "caducado")
        Try
            Dim refused = documentToKeep()
            Dim refusedUpload As New uploadForm(New List(Of String) From {refused})
            refusedUpload.Show()
            pumpUntil(Function() refusedUpload.IsDisposed)
            Assert.True(File.Exists(refused))
            Assert.Single(shown)
        Finally
            watch.Stop()
            server.writeDocumentServerSession()
        End Try
        boxes.Stop()
        Assert.Single(server.smartCollections, Function(c) CStr(c("name")) = "ETPrinter")
    End Sub

    <Fact>
    Sub UpdaterDownloadsChecksAndUnzipsANewerVersion()
        Dim folder = newFolder() & "/"
        Dim zipPath = folder & "paquete.zip"
        Using zip As New Ionic.Zip.ZipFile
            zip.AddEntry("programa.txt", "versión 2")
            zip.Save(zipPath)
        End Using
        Dim md5 = md5Class.GetFileMD5(zipPath)
        Dim feed = folder & "feed.xml"
        Dim writeFeed = Sub(version As String, sum As String) File.WriteAllText(feed, "<item><applicationName>ETPrinter</applicationName><preInstallActions>acciones.bat</preInstallActions>" &
                                                                                    "<url>" & New Uri(zipPath).AbsoluteUri & "</url><version>" & version & "</version><md5>" & sum & "</md5></item>")
        Dim result As New UpdaterResult
        Dim update As New updater With {.delegateObj = result}
        writeFeed("2.0.0.0", md5)
        update.downloadApplication(feed, New Version(1, 0), folder, "")
        Assert.Equal(New Version(2, 0, 0, 0), result.version)
        Assert.Equal("acciones.bat", result.actions)
        Assert.Equal("versión 2", File.ReadAllText(result.folder & "programa.txt"))

        result = New UpdaterResult
        update.delegateObj = result
        writeFeed("3.0.0.0", "00")
        update.downloadApplication(feed, New Version(1, 0), folder, "")
        Assert.Equal("MD5 incorrecto", result.failure.Message)

        result = New UpdaterResult
        update.delegateObj = result
        writeFeed("1.0.0.0", md5)
        update.downloadApplication(feed, New Version(1, 0, 0, 0), folder, "")
        Assert.Null(result.version)
        Assert.Null(result.failure)
    End Sub

    Private Class UpdaterResult
        Implements updater.updaterDelegate
        Public folder As String, version As Version, actions As String, failure As Exception
        Public Sub didFinishDownload(downloadedFilesFolder As String, newVersion As Version, installAcionsFile As String) Implements updater.updaterDelegate.didFinishDownload
            folder = downloadedFilesFolder : version = newVersion : actions = installAcionsFile
        End Sub
        Public Sub didFailDownload(ex As Exception) Implements updater.updaterDelegate.didFailDownload
            failure = ex
        End Sub
    End Class

    <Fact>
    Sub FormTemplatesAddsAndChangesFields()
        Using templates As New formTemplates
            templates.Show()
            Dim btnAnadir = CType(control(Of ToolStrip)(templates, "ToolStrip1").Items("btnAnadir"), ToolStripButton)
            btnAnadir.PerformClick()
            btnAnadir.PerformClick()
            Dim panel = control(Of Panel)(templates, "panelRight")
            Assert.Single(panel.Controls.OfType(Of formField))
            Dim first = panel.Controls.OfType(Of formField).Single
            first.delegateObj.addFieldPressed()
            first.delegateObj.addFieldPressed()
            Dim fields = panel.Controls.OfType(Of formField).Reverse.ToList
            Assert.Equal({0, 1, 2}, fields.Select(Function(f) control(Of ComboBox)(f, "cbTipoCampo").SelectedIndex).ToArray)

            Dim kind = control(Of ComboBox)(fields(0), "cbTipoCampo")
            kind.SelectedIndex = 2
            Dim answer = control(Of ComboBox)(fields(0), "cbTipoRespuesta")
            Assert.True(answer.Visible)
            Assert.Equal(0, answer.SelectedIndex)
            answer.SelectedIndex = 4
            Assert.True(control(Of TextBox)(fields(0), "tbMultiple").Visible)
            Assert.Equal(335, fields(0).Height)
            answer.SelectedIndex = 1
            Assert.False(control(Of TextBox)(fields(0), "tbMultiple").Visible)
        End Using
    End Sub

    <Fact>
    Sub UACSecurityKnowsAnAdministrator()
        Dim isRoot = Process.Start(New ProcessStartInfo("id", "-u") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd().Trim = "0"
        Assert.Equal(isRoot, UACSecurity.IsAdmin())
    End Sub

End Class
