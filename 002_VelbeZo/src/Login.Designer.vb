<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Login
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Login))
        Me.btnIniciarSesion = New System.Windows.Forms.Button()
        Me.tbMail = New System.Windows.Forms.TextBox()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtError = New System.Windows.Forms.Label()
        Me.panelLoggedin = New System.Windows.Forms.Panel()
        Me.lnkGestionar = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.txtMail = New System.Windows.Forms.Label()
        Me.btnLogOut = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.panelLoggedOut = New System.Windows.Forms.Panel()
        Me.panelLoading = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.panelLoggedin.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelLoggedOut.SuspendLayout()
        Me.panelLoading.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnIniciarSesion
        '
        Me.btnIniciarSesion.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIniciarSesion.Location = New System.Drawing.Point(12, 142)
        Me.btnIniciarSesion.Name = "btnIniciarSesion"
        Me.btnIniciarSesion.Size = New System.Drawing.Size(351, 35)
        Me.btnIniciarSesion.TabIndex = 0
        Me.btnIniciarSesion.Text = "Iniciar sesión"
        Me.btnIniciarSesion.UseVisualStyleBackColor = True
        '
        'tbMail
        '
        Me.tbMail.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMail.Location = New System.Drawing.Point(11, 31)
        Me.tbMail.Name = "tbMail"
        Me.tbMail.Size = New System.Drawing.Size(352, 25)
        Me.tbMail.TabIndex = 1
        '
        'tbPassword
        '
        Me.tbPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPassword.Location = New System.Drawing.Point(12, 84)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.Size = New System.Drawing.Size(352, 25)
        Me.tbPassword.TabIndex = 1
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Email"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(11, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Contraseña"
        '
        'txtError
        '
        Me.txtError.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtError.ForeColor = System.Drawing.Color.Red
        Me.txtError.Location = New System.Drawing.Point(12, 122)
        Me.txtError.Name = "txtError"
        Me.txtError.Size = New System.Drawing.Size(298, 17)
        Me.txtError.TabIndex = 3
        Me.txtError.Text = "Mensaje de error"
        Me.txtError.Visible = False
        '
        'panelLoggedin
        '
        Me.panelLoggedin.Controls.Add(Me.lnkGestionar)
        Me.panelLoggedin.Controls.Add(Me.GroupBox1)
        Me.panelLoggedin.Controls.Add(Me.btnOK)
        Me.panelLoggedin.Location = New System.Drawing.Point(0, 81)
        Me.panelLoggedin.Name = "panelLoggedin"
        Me.panelLoggedin.Size = New System.Drawing.Size(376, 153)
        Me.panelLoggedin.TabIndex = 8
        Me.panelLoggedin.Visible = False
        '
        'lnkGestionar
        '
        Me.lnkGestionar.AutoSize = True
        Me.lnkGestionar.Location = New System.Drawing.Point(21, 71)
        Me.lnkGestionar.Name = "lnkGestionar"
        Me.lnkGestionar.Size = New System.Drawing.Size(87, 13)
        Me.lnkGestionar.TabIndex = 7
        Me.lnkGestionar.TabStop = True
        Me.lnkGestionar.Text = "Gestionar iPads"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.txtMail)
        Me.GroupBox1.Controls.Add(Me.btnLogOut)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 60)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Usuario conectado"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox2.Image = Global.VelbeZo.My.Resources.Resources.ok
        Me.PictureBox2.Location = New System.Drawing.Point(13, 20)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(31, 30)
        Me.PictureBox2.TabIndex = 5
        Me.PictureBox2.TabStop = False
        '
        'txtMail
        '
        Me.txtMail.Location = New System.Drawing.Point(43, 26)
        Me.txtMail.Name = "txtMail"
        Me.txtMail.Size = New System.Drawing.Size(212, 24)
        Me.txtMail.TabIndex = 4
        Me.txtMail.Text = "usuario@usuario.com"
        '
        'btnLogOut
        '
        Me.btnLogOut.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogOut.Location = New System.Drawing.Point(261, 26)
        Me.btnLogOut.Name = "btnLogOut"
        Me.btnLogOut.Size = New System.Drawing.Size(85, 24)
        Me.btnLogOut.TabIndex = 0
        Me.btnLogOut.Text = "Cerrar sesión"
        Me.btnLogOut.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(14, 92)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(351, 34)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "Aceptar"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'panelLoggedOut
        '
        Me.panelLoggedOut.Controls.Add(Me.btnIniciarSesion)
        Me.panelLoggedOut.Controls.Add(Me.txtError)
        Me.panelLoggedOut.Controls.Add(Me.tbMail)
        Me.panelLoggedOut.Controls.Add(Me.tbPassword)
        Me.panelLoggedOut.Controls.Add(Me.Label1)
        Me.panelLoggedOut.Controls.Add(Me.Label2)
        Me.panelLoggedOut.Location = New System.Drawing.Point(0, 80)
        Me.panelLoggedOut.Name = "panelLoggedOut"
        Me.panelLoggedOut.Size = New System.Drawing.Size(376, 185)
        Me.panelLoggedOut.TabIndex = 9
        '
        'panelLoading
        '
        Me.panelLoading.Controls.Add(Me.ProgressBar1)
        Me.panelLoading.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelLoading.Location = New System.Drawing.Point(0, 248)
        Me.panelLoading.Name = "panelLoading"
        Me.panelLoading.Size = New System.Drawing.Size(376, 30)
        Me.panelLoading.TabIndex = 10
        Me.panelLoading.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(3, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(371, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BackgroundImage = Global.VelbeZo.My.Resources.Resources.banner
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(376, 77)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'Login
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 278)
        Me.Controls.Add(Me.panelLoading)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.panelLoggedin)
        Me.Controls.Add(Me.panelLoggedOut)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Login"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ET-Firmas - Login"
        Me.panelLoggedin.ResumeLayout(False)
        Me.panelLoggedin.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelLoggedOut.ResumeLayout(False)
        Me.panelLoggedOut.PerformLayout()
        Me.panelLoading.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnIniciarSesion As Button
    Friend WithEvents tbMail As TextBox
    Friend WithEvents tbPassword As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtError As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents panelLoggedin As Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents txtMail As Label
    Friend WithEvents btnLogOut As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents panelLoggedOut As Panel
    Friend WithEvents panelLoading As Panel
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents lnkGestionar As LinkLabel
End Class
