''' <summary>
''' The user's tablets: add one, rename the selected one, or remove the selected ones.
''' </summary>
Public Class manageTablets

    Private oapi As New API.pprivate
    Private tablets As New List(Of API.Tablet)

    Private Sub manageTablets_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        refreshTablets()
    End Sub

    Private Sub refreshTablets()
        Dim response As API.TabletsResponse = oapi.getTablets(localSettings.token)
        tablets = If(response.success AndAlso response.tablets IsNot Nothing, response.tablets, New List(Of API.Tablet))
        lstTablets.Items.Clear()
        For Each tablet As API.Tablet In tablets
            lstTablets.Items.Add(tablet.tabletName)
        Next
    End Sub

    ''' <summary>
    ''' With a tablet selected the name replaces its name; with none a new tablet is added.
    ''' </summary>
    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        If txtNombre.Text.Trim = "" Then Exit Sub
        Dim oldName As String = If(lstTablets.SelectedIndex >= 0, tablets(lstTablets.SelectedIndex).tabletName, "")
        Dim response As API.basicResponse = oapi.addTablet(localSettings.token, localSettings.userName, txtNombre.Text.Trim, oldName, "", "", "")
        If Not response.success Then MessageBox.Show(response.errorMessage, "Tabletas")
        txtNombre.Text = ""
        refreshTablets()
    End Sub

    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
        If lstTablets.SelectedIndices.Count = 0 Then Exit Sub
        Dim ids = lstTablets.SelectedIndices.Cast(Of Integer).Select(Function(i) tablets(i).idTablet.ToString)
        Dim response As API.basicResponse = oapi.removeTablets(String.Join(",", ids), localSettings.token)
        If Not response.success Then MessageBox.Show(response.errorMessage, "Tabletas")
        txtNombre.Text = ""
        refreshTablets()
    End Sub

    Private Sub lstTablets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTablets.SelectedIndexChanged
        If lstTablets.SelectedIndex >= 0 Then txtNombre.Text = tablets(lstTablets.SelectedIndex).tabletName
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub
End Class
