<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class requestSign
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(requestSign))
        Me.txtStatus = New System.Windows.Forms.Label()
        Me.panelBtns = New System.Windows.Forms.Panel()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.pbLoading = New System.Windows.Forms.PictureBox()
        Me.timerAnimation = New System.Windows.Forms.Timer(Me.components)
        Me.timerStartDownload = New System.Windows.Forms.Timer(Me.components)
        Me.panelBtns.SuspendLayout()
        CType(Me.pbLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtStatus
        '
        Me.txtStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtStatus.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtStatus.Location = New System.Drawing.Point(0, 0)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(566, 59)
        Me.txtStatus.TabIndex = 1
        Me.txtStatus.Text = "Enviando documento a la tableta"
        Me.txtStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panelBtns
        '
        Me.panelBtns.Controls.Add(Me.btnCerrar)
        Me.panelBtns.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelBtns.Location = New System.Drawing.Point(0, 382)
        Me.panelBtns.Name = "panelBtns"
        Me.panelBtns.Size = New System.Drawing.Size(566, 86)
        Me.panelBtns.TabIndex = 4
        Me.panelBtns.Visible = False
        '
        'btnCerrar
        '
        Me.btnCerrar.Location = New System.Drawing.Point(199, 26)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(164, 48)
        Me.btnCerrar.TabIndex = 4
        Me.btnCerrar.Text = "Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        Me.btnCerrar.Visible = False
        '
        'pbLoading
        '
        Me.pbLoading.BackgroundImage = My.Resources.Resources.sendToTablet
        Me.pbLoading.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pbLoading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbLoading.Image = My.Resources.Resources.lorvoto_transfiriendo_archivo
        Me.pbLoading.Location = New System.Drawing.Point(0, 0)
        Me.pbLoading.Name = "pbLoading"
        Me.pbLoading.Size = New System.Drawing.Size(566, 468)
        Me.pbLoading.TabIndex = 0
        Me.pbLoading.TabStop = False
        '
        'timerAnimation
        '
        Me.timerAnimation.Interval = 1000
        '
        'timerStartDownload
        '
        Me.timerStartDownload.Interval = 1000
        '
        'requestSign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(566, 468)
        Me.Controls.Add(Me.panelBtns)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.pbLoading)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "requestSign"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Firmar"
        Me.TopMost = True
        Me.panelBtns.ResumeLayout(False)
        CType(Me.pbLoading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pbLoading As System.Windows.Forms.PictureBox
    Friend WithEvents txtStatus As System.Windows.Forms.Label
    Friend WithEvents panelBtns As System.Windows.Forms.Panel
    Friend WithEvents btnCerrar As System.Windows.Forms.Button
    Friend WithEvents timerAnimation As System.Windows.Forms.Timer
    Friend WithEvents timerStartDownload As System.Windows.Forms.Timer
End Class
