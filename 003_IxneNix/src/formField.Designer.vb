<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formField
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnEliminar = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.cbTipoRespuesta = New System.Windows.Forms.ComboBox()
        Me.tbMultiple = New System.Windows.Forms.TextBox()
        Me.tbTitulo = New System.Windows.Forms.TextBox()
        Me.cbTipoCampo = New System.Windows.Forms.ComboBox()
        Me.tbParrafo = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lnkAnadirCampo = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Controls.Add(Me.cbTipoRespuesta)
        Me.GroupBox1.Controls.Add(Me.tbMultiple)
        Me.GroupBox1.Controls.Add(Me.tbTitulo)
        Me.GroupBox1.Controls.Add(Me.cbTipoCampo)
        Me.GroupBox1.Controls.Add(Me.tbParrafo)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(519, 298)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnUp)
        Me.Panel2.Controls.Add(Me.btnEliminar)
        Me.Panel2.Controls.Add(Me.btnDown)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(475, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(41, 277)
        Me.Panel2.TabIndex = 4
        '
        'btnUp
        '
        Me.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUp.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUp.Location = New System.Drawing.Point(7, 3)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(31, 23)
        Me.btnUp.TabIndex = 3
        Me.btnUp.Text = "↑"
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnEliminar
        '
        Me.btnEliminar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEliminar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEliminar.Location = New System.Drawing.Point(7, 61)
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(31, 23)
        Me.btnEliminar.TabIndex = 3
        Me.btnEliminar.Text = "x"
        Me.btnEliminar.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEliminar.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDown.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDown.Location = New System.Drawing.Point(7, 32)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(31, 23)
        Me.btnDown.TabIndex = 3
        Me.btnDown.Text = "↓"
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'cbTipoRespuesta
        '
        Me.cbTipoRespuesta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoRespuesta.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTipoRespuesta.FormattingEnabled = True
        Me.cbTipoRespuesta.Items.AddRange(New Object() {"Si/No", "Número", "Fecha", "Texto libre", "Selección múltiple", "Selección simple"})
        Me.cbTipoRespuesta.Location = New System.Drawing.Point(21, 109)
        Me.cbTipoRespuesta.Name = "cbTipoRespuesta"
        Me.cbTipoRespuesta.Size = New System.Drawing.Size(242, 25)
        Me.cbTipoRespuesta.TabIndex = 2
        '
        'tbMultiple
        '
        Me.tbMultiple.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMultiple.Location = New System.Drawing.Point(21, 148)
        Me.tbMultiple.Multiline = True
        Me.tbMultiple.Name = "tbMultiple"
        Me.tbMultiple.Size = New System.Drawing.Size(451, 131)
        Me.tbMultiple.TabIndex = 1
        '
        'tbTitulo
        '
        Me.tbTitulo.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbTitulo.Location = New System.Drawing.Point(21, 74)
        Me.tbTitulo.Name = "tbTitulo"
        Me.tbTitulo.Size = New System.Drawing.Size(451, 25)
        Me.tbTitulo.TabIndex = 1
        '
        'cbTipoCampo
        '
        Me.cbTipoCampo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoCampo.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbTipoCampo.FormattingEnabled = True
        Me.cbTipoCampo.Items.AddRange(New Object() {"Título", "Parrafo", "Pregunta"})
        Me.cbTipoCampo.Location = New System.Drawing.Point(21, 33)
        Me.cbTipoCampo.Name = "cbTipoCampo"
        Me.cbTipoCampo.Size = New System.Drawing.Size(242, 25)
        Me.cbTipoCampo.TabIndex = 0
        '
        'tbParrafo
        '
        Me.tbParrafo.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbParrafo.Location = New System.Drawing.Point(21, 74)
        Me.tbParrafo.Multiline = True
        Me.tbParrafo.Name = "tbParrafo"
        Me.tbParrafo.Size = New System.Drawing.Size(451, 131)
        Me.tbParrafo.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lnkAnadirCampo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 314)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(522, 31)
        Me.Panel1.TabIndex = 2
        '
        'lnkAnadirCampo
        '
        Me.lnkAnadirCampo.AutoSize = True
        Me.lnkAnadirCampo.Location = New System.Drawing.Point(7, 8)
        Me.lnkAnadirCampo.Name = "lnkAnadirCampo"
        Me.lnkAnadirCampo.Size = New System.Drawing.Size(78, 13)
        Me.lnkAnadirCampo.TabIndex = 0
        Me.lnkAnadirCampo.TabStop = True
        Me.lnkAnadirCampo.Text = "Añadir campo"
        '
        'formField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "formField"
        Me.Size = New System.Drawing.Size(522, 345)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbParrafo As System.Windows.Forms.TextBox
    Friend WithEvents tbTitulo As System.Windows.Forms.TextBox
    Friend WithEvents cbTipoCampo As System.Windows.Forms.ComboBox
    Friend WithEvents tbMultiple As System.Windows.Forms.TextBox
    Friend WithEvents cbTipoRespuesta As System.Windows.Forms.ComboBox
    Friend WithEvents btnEliminar As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lnkAnadirCampo As System.Windows.Forms.LinkLabel

End Class
