Imports System.Threading

''' <summary>
''' Sends the form parsed from the XML to one tablet, polls until the tablet has it, then until it
''' comes back signed, and downloads the signed form as [xml path without .xml]_signed.pdf.
''' </summary>
Public Class requestSignForm

    Public Property xmlPath As String
    Public Property tabletName As String
    Public Property definitiveSignedDocumentPath As String

    Public Sub New(pxmlPath As String, ptabletName As String)
        InitializeComponent()
        xmlPath = pxmlPath
        tabletName = ptabletName
        definitiveSignedDocumentPath = xmlPath.Substring(0, xmlPath.Length - ".xml".Length) & "_signed.pdf"
    End Sub

    Private Sub requestSignForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim worker As New Thread(AddressOf sendForm)
        worker.Start()
    End Sub

    Private Sub sendForm()
        Dim uploadResponse As API.basicResponse = New API.upload().uploadForm(localSettings.token, "-", "form=" & xmlParser.parseXML(xmlPath))
        If Not uploadResponse.success Then
            Me.Invoke(New Action(Of String)(AddressOf changeStatus), "No se ha podido enviar el formulario")
            Exit Sub
        End If

        Dim oapi As New API.pprivate
        Dim received As Boolean = False
        Do
            Dim pending As API.formResponse = oapi.checkFormPendingSign(localSettings.token, tabletName)
            If pending.success AndAlso pending.userForm IsNot Nothing Then
                If pending.userForm.enviado Then Exit Do
                If pending.userForm.recibido And Not received Then
                    received = True
                    Me.Invoke(New Action(Of String)(AddressOf changeStatus), "Esperando firma en la tableta")
                End If
            End If
            Thread.Sleep(2000)
        Loop

        Me.Invoke(New Action(Of String)(AddressOf changeStatus), "Formulario firmado correctamente")
        Using client As New MyWebClient
            client.DownloadFile(http.baseURL & "pprivate/downloadForm/?token=" & localSettings.token & "&tabletName=" & tabletName, definitiveSignedDocumentPath)
        End Using
        Me.Invoke(New Action(AddressOf Close))
    End Sub

    Private Sub changeStatus(ByVal status As String)
        txtStatus.Text = status
    End Sub
End Class
