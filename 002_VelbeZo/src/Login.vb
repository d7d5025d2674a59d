Imports VelbeZo.API

Public Class Login
    Private WithEvents lapi As New VelbeZo.API.Login


    Private Sub Login_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An empty token means signed out; a stored token is not checked here.
        If localSettings.token = "" Then
            'Si no hay token, ponemos al usuario en modo offline hasta que se loguee
            displayMode("login")
        Else
            'Si hay token, entramos directamente en modo online y no hacemos nada más
            displayMode("logged")
        End If

    End Sub

    Private Sub btnIniciarSesion_Click(sender As Object, e As EventArgs) Handles btnIniciarSesion.Click
        If panelLoggedOut.Visible = True Then
            panelLoading.Show()
            panelLoggedOut.Enabled = False
            lapi.requestToken_async(tbMail.Text, tbPassword.Text, False)
        End If
        
    End Sub

    Private Sub requestTokenDidFinish(ByVal result As stringResponse) Handles lapi.requestTokenDidFinish
        If result.success Then
            'si conecta con la BBDD y el login es correcto cargamos el modo online
            localSettings.token = result.value
            ' tbMail is disabled while the request runs, so it still holds the submitted email.
            localSettings.userName = tbMail.Text

            displayModeAux("logged")
        Else
            'si no ponemos el modo offline y mostramos el error
            localSettings.token = ""
            localSettings.userName = ""

            ' Keeps the typed email and password and the current height, so the user can correct
            ' and retry.
            displayModeAux("loginNonDestructive")

            MessageBox.Show("Usuario o contraseña incorrectos", "Inicio de sesión incorrecto", MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub btnLogOut_Click(sender As Object, e As EventArgs) Handles btnLogOut.Click
        'Logout, borramos el token
        localSettings.token = ""
        localSettings.userName = ""

        displayMode("login")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    'AUXILIAR DE INVOKER (para poder llamar desde threads)
    Delegate Sub displayModeCallBack(ByVal mode As String)
    ''' <summary>
    ''' Controls may only be touched from the thread that created them, so Invoke runs displayMode
    ''' on the form's thread.
    ''' </summary>
    Private Sub displayModeAux(ByVal mode As String)
        If Me.InvokeRequired Then
            Dim d As New displayModeCallBack(AddressOf displayMode)
            Me.Invoke(d, New Object() {mode})
        End If
    End Sub

    Private Sub displayMode(ByVal mode As String)
        ' Undo what btnIniciarSesion_Click did (disabled panel, visible loading bar), so every
        ' mode starts from an idle form.
        panelLoggedin.Enabled = True
        panelLoggedOut.Enabled = True
        panelLoading.Visible = False

        If mode = "login" Then
            Me.Text = "Iniciar sesión"
            panelLoggedin.Visible = False

            tbMail.Text = ""
            tbPassword.Text = ""

            Me.Height = 331
        ElseIf mode = "loginNonDestructive" Then 'esto se utiliza cuando has fallado el login online, que no borre lo que has puesto y no te sale peinado
            Me.Text = "Iniciar sesión"
            panelLoggedin.Visible = False
        Else
            Me.Text = "Usuario de firmas"
            panelLoggedin.Visible = True
            txtMail.Text = localSettings.userName

            Me.Height = 257

        End If

        ' Only panelLoggedin is set per mode; the logged-out panel always shows the opposite.
        panelLoggedOut.Visible = Not panelLoggedin.Visible
    End Sub

    Private Sub lnkGestionar_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkGestionar.LinkClicked
        Dim config As New manageTablets
        config.ShowDialog()

    End Sub
End Class
