''' <summary>
''' Lets the user pick a signature mode. Load clears localSettings.signatureMode, and each button
''' stores "free" or "fixed" and closes the form. Closing while the mode is still empty ends the
''' whole process instead of letting it continue.
''' </summary>
Public Class tipoFirma

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        localSettings.signatureMode = "free"
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        localSettings.signatureMode = "fixed"
        Me.Close()
    End Sub

    Private Sub tipoFirma_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If localSettings.signatureMode = "" Then
            Application.Exit()
            Environment.Exit(0)
        End If
    End Sub

    Private Sub tipoFirma_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        localSettings.signatureMode = ""
    End Sub
End Class
