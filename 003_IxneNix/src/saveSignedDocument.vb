Imports System.IO

''' <summary>
''' Offers to keep the signed document: saved where the user chooses, or stored in the document
''' server through uploadForm.
''' </summary>
Public Class saveSignedDocument

    Public Property signedPdfPath As String

    Public Sub New(ByVal psignedPdfPath As String)
        InitializeComponent()
        signedPdfPath = psignedPdfPath
        lblDocumento.Text = Path.GetFileName(signedPdfPath)
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        Using dialog As New SaveFileDialog With {.FileName = Path.GetFileName(signedPdfPath), .Filter = "PDF (*.pdf)|*.pdf"}
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                saveTo(dialog.FileName)
                Me.Close()
            End If
        End Using
    End Sub

    Public Sub saveTo(ByVal destinationPath As String)
        File.Copy(signedPdfPath, destinationPath, True)
    End Sub

    Private Sub btnDocumental_Click(sender As Object, e As EventArgs) Handles btnDocumental.Click
        Dim upload As New uploadForm(New List(Of String) From {signedPdfPath})
        upload.ShowDialog(Me)
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub
End Class
