''' <summary>
''' Shows the PDF's page as a frame at scale; a click places the one signature, and Aceptar sends
''' its point, in PDF points from the page's lower left corner, with pprivate.setFixedCoordinates.
''' Cancelar returns Cancel.
''' </summary>
Public Class chooseSignLocation

    Private pdfPath As String
    Private info As pdfInfo
    Private scale As Double
    Private chosen As Point? = Nothing

    Public Sub New(ByVal ppdfPath As String)
        InitializeComponent()
        pdfPath = ppdfPath
    End Sub

    Private Sub chooseSignLocation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        info = pdfEditor.getPfdInfo(pdfPath)
        nudPagina.Minimum = 1
        nudPagina.Maximum = info.numberOfPages
        nudPagina.Value = info.numberOfPages
        scale = Math.Min(panelPagina.MaximumSize.Width / info.width, panelPagina.MaximumSize.Height / info.height)
        panelPagina.Size = New Size(CInt(info.width * scale), CInt(info.height * scale))
    End Sub

    Private Sub panelPagina_MouseClick(sender As Object, e As MouseEventArgs) Handles panelPagina.MouseClick
        chosen = e.Location
        panelPagina.Invalidate()
    End Sub

    Private Sub panelPagina_Paint(sender As Object, e As PaintEventArgs) Handles panelPagina.Paint
        If chosen.HasValue Then e.Graphics.FillRectangle(Brushes.SteelBlue, chosen.Value.X - 20, chosen.Value.Y - 8, 40, 16)
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        If Not chosen.HasValue Then
            MessageBox.Show("Haz clic en la página donde debe ir la firma.", "Posición de la firma")
            Exit Sub
        End If
        Dim x As Integer = CInt(chosen.Value.X / scale)
        Dim y As Integer = CInt(info.height - chosen.Value.Y / scale)
        Dim response As API.basicResponse = New API.pprivate().setFixedCoordinates(localSettings.token, x.ToString, y.ToString, nudPagina.Value.ToString)
        If Not response.success Then
            MessageBox.Show("No se ha podido guardar la posición de la firma. " & response.errorMessage, "Posición de la firma")
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
