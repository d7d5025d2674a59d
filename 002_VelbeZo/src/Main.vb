' Runs one command-line signing task. It loads three dependency assemblies from embedded
' resources, closes other running copies and checks for updates, then reads name=value arguments.
' A stored token is checked with the server, and a login dialog appears when the token is missing
' or rejected. The src file then passes through a chain of modal dialogs, several of which can end
' the process early.
Imports System.IO
Imports System.Reflection
Imports VelbeZo.API

Module Main
    Private pdflocation As String
    Public Property alreadyLoadedAssemblies As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Handles only the simple names Model, Ionic.Zip and itextsharp, loading the matching byte
    ''' array from My.Resources. Any other name, or a full name listed in alreadyLoadedAssemblies,
    ''' returns Nothing, so normal resolution failure applies.
    ''' </summary>
    Private Function ResolveAssemblies(sender As Object, e As ResolveEventArgs) As Assembly
        If Not alreadyLoadedAssemblies.Contains(e.Name) Then
            ' AssemblyName parses the full display name, so the Select compares only the simple
            ' name.
            Dim nameParts = New AssemblyName(e.Name)
            Select Case nameParts.Name
                Case "Model"
                    Return Assembly.Load(My.Resources.Model)
                Case "Ionic.Zip"
                    Return Assembly.Load(My.Resources.Ionic_Zip)
                Case "itextsharp"
                    Return Assembly.Load(My.Resources.itextsharp)
            End Select
        End If

        Return Nothing
    End Function

    Sub main()
        ' Registered before every other step, so that later code using types from the embedded
        ' assemblies can have them resolved.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveAssemblies
        commonInitOperations()
        checkUpdates()
        cleanOldFiles()

        Dim arguments = Environment.GetCommandLineArgs().ToList()
        ' GetCommandLineArgs includes the executable path, so a count of 1 means no arguments and
        ' only the instructions dialog is shown.
        If (arguments.Count = 1) Then
            Dim intruccionesform As intruccionesUso = New intruccionesUso()
            intruccionesform.ShowDialog()
            Application.Exit()
            Environment.Exit(0)
            Return
        End If

        Dim updatePath = getValueForArgument(arguments, "updatepath")
        If updatePath <> "" Then
            ' program was run from update folder to update executable
            Dim currentAPI = File.ReadAllBytes(Application.ExecutablePath)
            ' Overwrites the file at updatepath with the bytes of the running executable.
            File.WriteAllBytes(updatePath, currentAPI)
            MessageBox.Show("API de firma actualizada correctamente. A continuación en necesario volver a lanzar el proceso que se estaba realizando manualmente.")
            Application.Exit()
            Environment.Exit(0)
            Return
        End If
        Dim needsLogin = False
        ' first, must check if at least one user have logged in
        Dim showLoginWindow = getValueForArgument(arguments, "showloginwindow")
        ' An empty token always needs a login; otherwise the server's tokenIsValid answer decides.
        If localSettings.token = "" Then
            needsLogin = True
        Else
            needsLogin = Not New API.Login().tokenIsValid(localSettings.token, False).success
        End If
        ' A token the server no longer accepts is dropped, so the login below asks for a new one.
        If needsLogin Then localSettings.token = ""
        ' Any casing of "true" shows the login dialog and then exits whatever its result, so no
        ' signing happens in that run.
        If (showLoginWindow.ToLower() = "true") Then
            Dim login = New Login()
            login.ShowDialog()
            Application.Exit()
            Environment.Exit(0)
        End If

        If (needsLogin) Then
            Dim login = New Login()
            login.ShowDialog()
            ' The run stops if the token is still empty after the dialog.
            If (localSettings.token = "") Then
                message.print("Error: No se ha iniciado sesión.")
                Application.Exit()
                Environment.Exit(0)
            End If
        End If

        pdflocation = getValueForArgument(arguments, "src")
        If pdflocation = "" Then
            message.print("Error: falta el parámetro src")
            Application.Exit()
            Environment.Exit(0)
        End If
        ' A value without "\" is treated as relative, e.g. "doc.pdf" becomes "<current
        ' dir>\doc.pdf". The case is kept, so the file is found where names are case-sensitive.
        If Not pdflocation.Contains("\") Then
            pdflocation = Environment.CurrentDirectory + "\" + pdflocation
        End If

        Dim mode = getValueForArgument(arguments, "mode")
        ' Only these exact lowercase values change signatureMode; any other value leaves the
        ' stored mode as it was.
        If mode = "free" Then
            localSettings.signatureMode = "free"
        End If
        If mode = "fixed" Then
            localSettings.signatureMode = "fixed"
        End If
        If mode = "debug" Then
            localSettings.signatureMode = "debug"
        End If

        ' The dialog appears only when mode was absent and src does not end in xml (any case); an
        ' unrecognised mode also skips it.
        If Not pdflocation.ToLower().EndsWith("xml") And mode = "" Then
            Dim tipoFirma As New tipoFirma()
            tipoFirma.ShowDialog()
        End If

        If (localSettings.signatureMode = "fixed") Then
            Dim chooseSignLocationForm As New chooseSignLocation(pdflocation)
            Dim signLocationResult = chooseSignLocationForm.ShowDialog()
            ' Cancelling the position choice in fixed mode ends the run.
            If (signLocationResult = DialogResult.Cancel) Then
                Application.Exit()
                Environment.Exit(0)
            End If
        End If

        Dim selectTabletForm = New selectTablet()
        selectTabletForm.ShowDialog()
        Dim selectedTabletName = selectTabletForm.tabletName

        If selectedTabletName = "" Then
            Application.Exit()
            Environment.Exit(0)
        End If
        ' XML sources go straight to requestSignForm; other files are uploaded as a one-item list
        ' and then passed to requestSign.
        If pdflocation.ToLower().EndsWith("xml") Then
            Dim requestSignForm = New requestSignForm(pdflocation, selectedTabletName)
            requestSignForm.ShowDialog()

        Else
            Dim uploadFilesForm As uploadForm = New uploadForm(New List(Of String) From {pdflocation}, selectedTabletName)
            uploadFilesForm.ShowDialog()
            Dim requestSignDialog = New requestSign(pdflocation, selectedTabletName)
            requestSignDialog.ShowDialog()
        End If
        ' Application.Exit only closes message loops; Environment.Exit ends the process with code
        ' 0.
        Application.Exit()
        Environment.Exit(0)

    End Sub

    Private Sub checkUpdates()
        updateManager.checkUpdates()
    End Sub

    Private Sub cleanOldFiles()
    End Sub

    Private Sub commonInitOperations()
        ' If with two arguments keeps the current http.baseURL when the apiBaseURL setting is
        ' Nothing.
        http.baseURL = If(Configuration.ConfigurationManager.AppSettings("apiBaseURL"), http.baseURL)
        closeOtherInstances()
        My.User.InitializeWithWindowsUser()
        Application.EnableVisualStyles()
        AddHandler AppDomain.CurrentDomain.UnhandledException,
    New UnhandledExceptionEventHandler(AddressOf unhandledExceptionHandler)
    End Sub


    ''' <summary>
    ''' Returns the text between the first and second "=" of the first argument whose lowercase form
    ''' starts with argumentName, e.g. "SRC=C:\a.pdf" gives "C:\a.pdf". With no match, Find returns
    ''' Nothing and Split throws; without "=", index 1 throws. Both cases return "".
    ''' </summary>
    Private Function getValueForArgument(arguments As List(Of String), argumentName As String) As String
        Try
            Return arguments.Find(Function(x) x.ToLower().StartsWith(argumentName.ToLower())).Split("=")(1)
        Catch ex As Exception
            Return ""
        End Try

    End Function

    Public Sub unhandledExceptionHandler(ByVal sender As Object,
                                     ByVal args As UnhandledExceptionEventArgs)
        MessageBox.Show("Error inesperado")
        ' ExceptionObject is typed Object, so message is read by late binding before exiting with
        ' code -1.
        MessageBox.Show(CStr(args.ExceptionObject.message))
        Environment.Exit(-1)
    End Sub

    Private Sub closeOtherInstances()
        ' Runs at startup, so a newly launched copy closes earlier ones and only the latest
        ' survives.
        Dim current = Process.GetCurrentProcess()
        ' Kills every other process named VelbeZo, sparing this one by Id.
        For Each process As Process In Process.GetProcessesByName("VelbeZo")
            If (process.Id <> current.Id) Then
                process.Kill()
            End If
        Next
    End Sub


End Module
