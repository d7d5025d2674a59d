<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formularios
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formularios))
        Me.panelButton = New System.Windows.Forms.Panel()
        Me.btnGenerar = New System.Windows.Forms.Button()
        Me.panelMail = New System.Windows.Forms.Panel()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.LinkReload = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.linkAddTemplate = New System.Windows.Forms.LinkLabel()
        Me.panelButton.SuspendLayout()
        Me.panelMail.SuspendLayout()
        Me.panelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelButton
        '
        Me.panelButton.Controls.Add(Me.btnGenerar)
        Me.panelButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelButton.Location = New System.Drawing.Point(0, 361)
        Me.panelButton.Name = "panelButton"
        Me.panelButton.Size = New System.Drawing.Size(386, 51)
        Me.panelButton.TabIndex = 1
        '
        'btnGenerar
        '
        Me.btnGenerar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGenerar.Enabled = False
        Me.btnGenerar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGenerar.Location = New System.Drawing.Point(0, 0)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(386, 51)
        Me.btnGenerar.TabIndex = 0
        Me.btnGenerar.Text = "Generar"
        Me.btnGenerar.UseVisualStyleBackColor = True
        '
        'panelMail
        '
        Me.panelMail.Controls.Add(Me.TreeView1)
        Me.panelMail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelMail.Location = New System.Drawing.Point(0, 34)
        Me.panelMail.Name = "panelMail"
        Me.panelMail.Size = New System.Drawing.Size(386, 327)
        Me.panelMail.TabIndex = 2
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ItemHeight = 35
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.ShowLines = False
        Me.TreeView1.ShowPlusMinus = False
        Me.TreeView1.ShowRootLines = False
        Me.TreeView1.Size = New System.Drawing.Size(386, 327)
        Me.TreeView1.TabIndex = 0
        '
        'panelTop
        '
        Me.panelTop.Controls.Add(Me.LinkReload)
        Me.panelTop.Controls.Add(Me.Label1)
        Me.panelTop.Controls.Add(Me.linkAddTemplate)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(386, 34)
        Me.panelTop.TabIndex = 3
        '
        'LinkReload
        '
        Me.LinkReload.AutoSize = True
        Me.LinkReload.Location = New System.Drawing.Point(230, 9)
        Me.LinkReload.Name = "LinkReload"
        Me.LinkReload.Size = New System.Drawing.Size(52, 13)
        Me.LinkReload.TabIndex = 2
        Me.LinkReload.TabStop = True
        Me.LinkReload.Text = "Recargar"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Selecciona una plantilla de formulario"
        '
        'linkAddTemplate
        '
        Me.linkAddTemplate.AutoSize = True
        Me.linkAddTemplate.Location = New System.Drawing.Point(288, 9)
        Me.linkAddTemplate.Name = "linkAddTemplate"
        Me.linkAddTemplate.Size = New System.Drawing.Size(86, 13)
        Me.linkAddTemplate.TabIndex = 0
        Me.linkAddTemplate.TabStop = True
        Me.linkAddTemplate.Text = "Añadir plantilla"
        '
        'formularios
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 412)
        Me.Controls.Add(Me.panelMail)
        Me.Controls.Add(Me.panelButton)
        Me.Controls.Add(Me.panelTop)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formularios"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formularios"
        Me.panelButton.ResumeLayout(False)
        Me.panelMail.ResumeLayout(False)
        Me.panelTop.ResumeLayout(False)
        Me.panelTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelButton As System.Windows.Forms.Panel
    Friend WithEvents btnGenerar As System.Windows.Forms.Button
    Friend WithEvents panelMail As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents panelTop As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents linkAddTemplate As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkReload As System.Windows.Forms.LinkLabel
End Class
