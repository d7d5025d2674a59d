' Polls a signing API until a PDF has reached the named tablet and then until it is signed,
' showing progress on this form, then downloads the signed copy beside the original file. Control
' runs from Load through checkIfDocumentIsReceived and documentReceivedDidFinish, then
' checkIfDocumentIsSigned and documentSignedDidFinish, to changeMode(2), whose timer starts
' downloadDocument. Each completion handler starts the next request itself, so polling continues
' until a success. Every API call and the download URL reuse pdfName and tabletName, and iteration
' counts the failed received checks.
Imports System.ComponentModel

Public Class requestSign
    Private WithEvents oapi As New API.signProcess
    Public Sub New(ppdfLocation As String, ptabletName As String)
        ' This call is required by the designer.
        InitializeComponent()

        pdfLocation = ppdfLocation
        ' Only the file name is sent to the API, so C:\docs\a.pdf is sent as a.pdf.
        pdfName = New IO.FileInfo(pdfLocation).Name
        tabletName = ptabletName

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property iteration As Integer = 0
    Public Property pdfLocation As String = ""
    Public Property pdfName As String = ""
    Public Property tabletName As String

    Private Sub requestSign_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The attempt counter restarts each time the form loads.
        iteration = 0
        checkIfDocumentIsReceived()
    End Sub

    Private Sub checkIfDocumentIsReceived()

        oapi.documentReceived_async(localSettings.token, pdfName, tabletName, False)

    End Sub

    Private Sub documentReceivedDidFinish(result As API.basicResponse) Handles oapi.documentReceivedDidFinish
        If (result.success) Then
            If (Me.InvokeRequired) Then
                Dim d = New changeModeCallBack(AddressOf changeMode)
                Me.Invoke(d, New Object() {1})
            End If
            checkIfDocumentIsSigned()
        Else
            ' For this tablet name, the second failed check (iteration 1) moves straight to signed
            ' polling without showing mode 1.
            If (iteration = 1 And tabletName = "DISPOSITIVO DE DESARROLLO") Then
                checkIfDocumentIsSigned()

                Exit Sub
            End If

            ' The seventh failure (iteration 6) shows the no-tablet message, but polling still
            ' goes on afterwards.
            If (iteration = 6) Then
                If (Me.InvokeRequired) Then
                    Dim d = New changeModeCallBack(AddressOf changeMode)
                    Me.Invoke(d, New Object() {3})
                End If
            End If

            ' Each failure waits 2 seconds on the thread that raised the event, so mode 3 appears
            ' after about 12 seconds of waiting.
            Threading.Thread.Sleep(2000)
            iteration = iteration + 1
            checkIfDocumentIsReceived()
        End If
    End Sub

    Private Sub checkIfDocumentIsSigned()

        oapi.documentSigned_async(localSettings.token, pdfName, tabletName, False)
    End Sub

    Private Sub documentSignedDidFinish(result As API.basicResponse) Handles oapi.documentSignedDidFinish

        If (result.success) Then
            If (Me.InvokeRequired) Then
                Dim d = New changeModeCallBack(AddressOf changeMode)
                Me.Invoke(d, New Object() {2})
            End If
        Else
            ' Signed checks have no attempt limit and repeat every 4 seconds until one succeeds.
            Threading.Thread.Sleep(4000)
            checkIfDocumentIsSigned()
        End If
    End Sub

    Public Delegate Sub changeModeCallBack(ByVal mode As Integer)

    ''' <summary>
    ''' Mode 1 means waiting for the signature, 2 means signed and 3 means no tablet found; any
    ''' other value changes nothing.
    ''' </summary>
    Private Sub changeMode(ByVal mode As Integer)
        If (mode = 1) Then
            txtStatus.Text = "Esperando firma en la tableta"
            pbLoading.Image = My.Resources.lorvoto_firmando

        ElseIf (mode = 2) Then
            txtStatus.Text = "Documento firmado correctamente"
            pbLoading.Image = My.Resources.lorvoto_exito
            timerAnimation.Enabled = True

            panelBtns.Visible = True

            ' The download starts from a timer tick, so it begins on the form's thread.
            timerStartDownload.Enabled = True
        ElseIf (mode = 3) Then
            txtStatus.Text = "No se ha encontrado tableta"
            pbLoading.Image = My.Resources.lorvoto_error
            timerAnimation.Enabled = True

        End If
    End Sub

    Private Sub timerStartDownload_Tick(sender As Object, e As EventArgs) Handles timerStartDownload.Tick
        ' The timer is turned off first so the download starts only once.
        timerStartDownload.Enabled = False

        downloadDocument()
    End Sub

    Private Sub timerAnimation_Tick(sender As Object, e As EventArgs) Handles timerAnimation.Tick
        ' Stops after one interval, leaving the result image in place.
        timerAnimation.Enabled = False
        pbLoading.Enabled = False
    End Sub


    Public Property dp As downloadProgress
    Public Property definitiveSignedDocumentPath As String
    Public Property downloadPath As String

    Private client As MyWebClient
    Private Sub downloadDocument()
        client = New MyWebClient
        AddHandler client.DownloadProgressChanged, AddressOf client_ProgressChanged
        AddHandler client.DownloadFileCompleted, AddressOf client_DownloadCompleted
        ' Only the extension at the end is replaced, in any case: C:\doc.PDF becomes C:\doc_signed.pdf.
        definitiveSignedDocumentPath = If(pdfLocation.ToLower().EndsWith(".pdf"), pdfLocation.Substring(0, pdfLocation.Length - ".pdf".Length), pdfLocation) & "_signed.pdf"
        ' The file downloads to a unique temporary path, so the final path is only touched once
        ' the download succeeds.
        downloadPath = IO.Path.GetTempPath() & Guid.NewGuid.ToString
        ' Each value is escaped so that names with spaces or ampersands stay single query
        ' parameters.
        Dim url As String = http.baseURL & "pprivate/downloadDocument/signed/?token=" & Uri.EscapeDataString(localSettings.token) & "&name=" & Uri.EscapeDataString(pdfName) & "&tabletName=" & Uri.EscapeDataString(tabletName)
        dp = New downloadProgress
        dp.Show()
        client.DownloadFileAsync(New Uri(url), downloadPath)

    End Sub

    Private Sub client_DownloadCompleted(sender As Object, e As AsyncCompletedEventArgs)
        ' The progress reaches 100 even when the download failed or was cancelled.
        dp.setProgress(100)
        ' A failed or cancelled download leaves any earlier signed copy in place.
        If e.Error Is Nothing AndAlso Not e.Cancelled Then
            If (IO.File.Exists(definitiveSignedDocumentPath)) Then
                ' File.Move throws if the target exists, so any older signed copy is deleted
                ' first.
                IO.File.Delete(definitiveSignedDocumentPath)
            End If
            IO.File.Move(downloadPath, definitiveSignedDocumentPath)
        End If
        dp.Close()
        Threading.Thread.Sleep(2000)

        ' The form closes whatever the outcome of the download.
        Me.Close()
    End Sub

    Private Sub client_ProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
        ' Errors from updating the progress window are ignored, so they never stop the download.
        Try
            dp.setProgress(e.ProgressPercentage)
        Catch ex As Exception

        End Try
    End Sub
End Class
