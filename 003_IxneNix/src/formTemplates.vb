''' <summary>
''' Builds a template editor by adding formField controls to panelRight, choosing each field's mode
''' from how many fields have been added so far. The class implements formFieldDelegate and passes
''' itself to every new field, so a field can call addFieldPressed to append the next one. The
''' Añadir button only starts that chain when no field exists yet.
''' </summary>
Public Class formTemplates
    Implements formField.formFieldDelegate

    Dim fieldCount As Integer = 0

    Public Sub addFieldPressed() Implements formField.formFieldDelegate.addFieldPressed
        Dim field As formField
        ' The first field is titulo, the second parrafo, and every later one pregunta; for
        ' example, with fieldCount at 2 the new field is a pregunta.
        If fieldCount = 0 Then
            field = New formField(formField.formFieldMode.titulo, Me)
        ElseIf fieldCount = 1 Then
            field = New formField(formField.formFieldMode.parrafo, Me)
        Else
            field = New formField(formField.formFieldMode.pregunta, Me)
        End If
        field.Visible = False
        Me.panelRight.Controls.Add(field)
        field.BringToFront()
        field.Visible = True

        fieldCount += 1
    End Sub

    Private Sub btnAnadir_Click(sender As Object, e As EventArgs) Handles btnAnadir.Click
        ' Only the very first field is created here; later ones come through the delegate callback
        ' from the fields themselves.
        If fieldCount = 0 Then
            addFieldPressed()
        End If
    End Sub

    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click

    End Sub

    Private Sub formTemplates_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
