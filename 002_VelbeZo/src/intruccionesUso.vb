''' <summary>
''' On load, puts the application version in front of TextBox1's existing text. Aceptar exits the
''' application. Closing the form by any route also ends the whole process through Environment.Exit,
''' so this form's lifetime is the program's lifetime.
''' </summary>
Public Class intruccionesUso

    Private Sub Aceptar_Click(sender As System.Object, e As System.EventArgs) Handles Aceptar.Click
        Application.Exit()
        Environment.Exit(0)
    End Sub

    Private Sub intruccionesUso_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Environment.Exit(0)
    End Sub

    Private Sub intruccionesUso_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = "Versión: " + My.Application.Info.Version.ToString + vbNewLine + TextBox1.Text
    End Sub
End Class
