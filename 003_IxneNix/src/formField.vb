''' <summary>
''' A form-builder row that shows the inputs and sets the height for one field kind: title,
''' paragraph or question. For questions, it also adjusts to the answer kind. The constructor
''' applies the starting mode and docks the control to the top. Picking a field kind re-applies it
''' through showMode. The add link calls the delegate given at construction, with no null check.
''' </summary>
Public Class formField

    Public Interface formFieldDelegate
        Sub addFieldPressed()
    End Interface
    Public Enum formFieldMode
        titulo
        pregunta
        parrafo
    End Enum

    Public Property delegateObj As formFieldDelegate
    Public Sub New(pformFieldMode As formFieldMode, pdelegateObj As formFieldDelegate)

        InitializeComponent()

        ' Setting cbTipoCampo.SelectedIndex in showMode raises its SelectedIndexChanged handler,
        ' which calls showMode again with the same mode, so the layout is applied twice.
        showMode(pformFieldMode)
        Me.Dock = DockStyle.Top

        Me.delegateObj = pdelegateObj

    End Sub

    Private Sub showMode(pformFieldMode As formFieldMode)
        tbTitulo.Visible = False
        tbParrafo.Visible = False
        tbMultiple.Visible = False
        cbTipoCampo.Visible = True
        cbTipoRespuesta.Visible = False

        ' The combo order (titulo 0, parrafo 1, pregunta 2) differs from the enum order, so the
        ' mapping is written out here and in the handler below.
        Select Case pformFieldMode
            Case formFieldMode.titulo
                cbTipoCampo.SelectedIndex = 0

                tbTitulo.Visible = True
                Me.Height = 161

            Case formFieldMode.parrafo
                cbTipoCampo.SelectedIndex = 1

                tbParrafo.Visible = True
                Me.Height = 263

            Case formFieldMode.pregunta
                cbTipoCampo.SelectedIndex = 2
                ' This raises the answer handler, which hides tbMultiple and sets the height to
                ' 175.
                cbTipoRespuesta.SelectedIndex = 0

                tbTitulo.Visible = True
                tbMultiple.Visible = False
                cbTipoRespuesta.Visible = True
                Me.Height = 175
        End Select

    End Sub


    Private Sub cbTipoCampo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoCampo.SelectedIndexChanged

        Select Case cbTipoCampo.SelectedIndex
            Case 0
                showMode(formFieldMode.titulo)
            Case 1
                showMode(formFieldMode.parrafo)
            Case 2
                showMode(formFieldMode.pregunta)
        End Select

    End Sub

    Private Sub cbTipoRespuesta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipoRespuesta.SelectedIndexChanged

        ' Only answer indexes 4 and 5 show the options box and grow the row to 335. Every other
        ' index, including -1, restores the question layout.
        Select Case cbTipoRespuesta.SelectedIndex
            Case 4
                tbMultiple.Visible = True
                Me.Height = 335

            Case 5
                tbMultiple.Visible = True
                Me.Height = 335

            Case Else
                tbMultiple.Visible = False
                Me.Height = 175

        End Select

    End Sub

    Private Sub lnkAnadirCampo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkAnadirCampo.LinkClicked
        delegateObj.addFieldPressed()

    End Sub
End Class
