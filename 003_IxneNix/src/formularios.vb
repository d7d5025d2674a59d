' Lists the XML templates found in the templates folder in a tree, then collects the bracketed
' placeholder names from the selected template and asks the user for their values through an
' alertViewForm. btnGenerar_Click fills the shared variables list and shows the dialog, which
' calls back into didAccept. didAccept relies on that list and on the node that is still selected
' to read the template again, substitute the values and the date, and write the result to the
' created-forms folder. It then runs an external signing program and opens the signed PDF if one
' was produced.
Imports System.IO

Public Class formularios
    Implements alertViewForm.alertViewFormDelegate

    Private Sub btnGenerar_Click(sender As Object, e As EventArgs) Handles btnGenerar.Click
        If Me.TreeView1.SelectedNode IsNot Nothing Then
            ' The folder setting is joined directly to the node text, so rutaCarpetaFormularios
            ' must end with a path separator.
            Dim rutaPlantilla As String = IxneNix.localSettings.rutaCarpetaFormularios & Me.TreeView1.SelectedNode.Text & ".xml"
            ' Every file left in the created-forms folder is deleted before each generation.
            For Each str As String In Directory.GetFiles(IxneNix.localSettings.rutaCarpetaFormulariosCreados)
                File.Delete(str)
            Next

            ' Read with Encoding.Default, as didAccept reads it, so the names found here match its text.
            Dim xmlContent As String = File.ReadAllText(rutaPlantilla, System.Text.Encoding.Default)
            variables = New List(Of String)
            ' Splitting on "[" leaves each placeholder at the start of a piece, and the text up to
            ' its first "]" is the name; for example, "Sr. [NOMBRE], [FECHA]" gives the pieces
            ' "Sr. ", "NOMBRE], " and "FECHA]", which yield NOMBRE and FECHA.
            Dim partes As String() = xmlContent.Split("["c)
            For Each p As String In partes
                If p.Contains("]") Then
                    Dim parte As String = p.Substring(0, p.IndexOf("]"))
                    ' Each name is kept once, in order of first appearance, and FECHA is left out
                    ' because didAccept fills it with the current date.
                    If Not variables.Contains(parte) And parte <> "FECHA" Then
                        variables.Add(parte)
                    End If
                End If
            Next

            alert = New alertViewForm("Variables", "", "Cancelar", "Aceptar", variables.ToArray())
            ' Setting the delegate before ShowDialog routes Aceptar and Cancelar to didAccept and
            ' didCancel.
            alert.delegateObj = Me
            alert.ShowDialog()

        End If

    End Sub

    Private alert As alertViewForm
    ''' <summary>
    ''' Filled by btnGenerar_Click and read by didAccept, so both methods see the same placeholder
    ''' names in the same order.
    ''' </summary>
    Private variables As New List(Of String)

    Private Sub panelTop_Paint(sender As Object, e As PaintEventArgs) Handles panelTop.Paint

    End Sub

    Private Sub linkAddTemplate_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkAddTemplate.LinkClicked

        System.Diagnostics.Process.Start(localSettings.rutaCarpetaFormularios)

    End Sub

    Private Sub formularios_Load(sender As Object, e As EventArgs) Handles Me.Load

        loadForms()
    End Sub

    Private Sub loadForms()
        Me.TreeView1.Nodes.Clear()
        For Each path In Directory.GetFiles(localSettings.rutaCarpetaFormularios)
            If path.ToLower.EndsWith(".xml") Then
                Dim fileInfo As New FileInfo(path)
                ' The extension is stripped here because the node text is later used to rebuild
                ' the template path.
                Dim m As String = fileInfo.Name.Replace(".xml", "").Replace(".XML", "")
                Me.TreeView1.Nodes.Add(m)
            End If
        Next
    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Generar is only enabled after a selection, so SelectedNode is set when it is clicked.
        btnGenerar.Enabled = True
    End Sub

    Public Sub didAccept(textBoxes As List(Of TextBox), sender As alertViewForm) Implements alertViewForm.alertViewFormDelegate.didAccept
        Dim rutaPlantilla As String = localSettings.rutaCarpetaFormularios & Me.TreeView1.SelectedNode.Text & ".xml"

        Dim xmlContent As String = File.ReadAllText(rutaPlantilla, System.Text.Encoding.Default)

        For Each variable In variables
            Dim v As String = variable
            ' Each dialog textbox is matched by a Name equal to the variable, and its text
            ' replaces every occurrence of that placeholder.
            Dim textbox As TextBox = textBoxes.Find(Function(x As TextBox) x.Name = v)
            Dim t As String = textbox.Text
            xmlContent = xmlContent.Replace("[" & variable & "]", t)
        Next
        xmlContent = xmlContent.Replace("[FECHA]", Now.ToShortDateString())

        ' The value entered for the first variable names the output file, and "temp" is used when
        ' the template has no placeholders.
        Dim title As String = "temp"
        If variables.Count > 0 Then
            title = textBoxes.Find(Function(x As TextBox) x.Name = variables(0)).Text
        End If

        Dim path As String = localSettings.rutaCarpetaFormulariosCreados & "Formulario " & title & ".xml"
        ' The code looks for the signed PDF at the same name, with ".xml" replaced by
        ' "_signed.pdf".
        Dim path2 As String = path.Replace(".xml", "_signed.pdf")
        IO.File.WriteAllText(path, xmlContent, System.Text.Encoding.Default)
        ' The path is quoted so that spaces survive as one argument, and WaitForExit blocks until
        ' the program ends, so the PDF check below runs only after it finishes.
        System.Diagnostics.Process.Start("ETFirma API.exe", "src=" & Chr(34) & path & Chr(34)).WaitForExit()
        If File.Exists(path2) Then
            Dim f As New saveSignedDocument(path2)
            f.ShowDialog()
        End If

    End Sub

    Public Sub didCancel(sender As alertViewForm) Implements alertViewForm.alertViewFormDelegate.didCancel

    End Sub

    Private Sub LinkReload_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkReload.LinkClicked
        ' Rebuilds the tree so that templates added to the folder opened by linkAddTemplate
        ' appear.
        loadForms()
    End Sub
End Class
