''' <summary>
''' Lists the user's tablets; tabletName holds the one chosen, or "" when none is.
''' </summary>
Public Class selectTablet

    Public Property tabletName As String = ""

    Private Sub selectTablet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim response As API.TabletsResponse = New API.pprivate().getTablets(localSettings.token)
        If response.success AndAlso response.tablets IsNot Nothing Then
            For Each tablet As API.Tablet In response.tablets
                lstTablets.Items.Add(tablet.tabletName)
            Next
        End If
        If lstTablets.Items.Count > 0 Then lstTablets.SelectedIndex = 0
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click, lstTablets.DoubleClick
        If lstTablets.SelectedItem IsNot Nothing Then tabletName = CStr(lstTablets.SelectedItem)
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        tabletName = ""
        Me.Close()
    End Sub
End Class
