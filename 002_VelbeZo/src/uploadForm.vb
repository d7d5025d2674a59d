' Uploads a list of files in base64 chunks through API.upload while a progress bar shows how far
' each file has gone. Shown starts a worker thread that runs the upload, and Invoke sends progress
' updates and the final close back to the UI thread. Each chunk is sent with the upload id from
' the previous response, and after a file's last chunk its upload is committed with the file name
' and tabletName.
Imports System.Threading

Public Class uploadForm

    Property filepaths As New List(Of String)
    Property tabletName As String

    Public Sub New(ByVal pPaths As List(Of String), ptabletName As String)
        InitializeComponent()
        filepaths = pPaths
        tabletName = ptabletName
    End Sub

    Private Sub uploadForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The form closes only after startUploadFDoc returns, whether it finished or stopped on an
        ' error.
        Dim hilo As New Thread(New ThreadStart(AddressOf Me.sendAction))
        hilo.Start()
    End Sub


    Delegate Sub callBack(ByVal params As Object)
    Private Sub sendAction()
        ' Shown starts this on a worker thread, so InvokeRequired is true; the upload runs here and
        ' only the close goes back to the UI thread.
        If Me.InvokeRequired Then
            startUploadFDoc(filepaths)
            Dim d As New closecallBack(AddressOf Close)
            Me.Invoke(d)
        End If
    End Sub

    Private Sub updateProgressBar(params As Object)
        ' Hay que evitar que tire la barra de progreso del estilo marquee, que es la más feina i no queda bé.
        Dim progreso As Double = CDbl(params)
        ' Values above Maximum would make the Value assignment throw.
        If progreso > 100 Then
            progreso = 100
        End If

        ProgressBar1.Style = ProgressBarStyle.Continuous
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = CInt(progreso)
    End Sub

    Private Sub startUploadFDoc(filepaths As List(Of String))
        Dim uploadAPI As New API.upload
        message.print("Subiendo el documento")

        For Each filepath In filepaths
            ' The first chunk goes with an empty id, and each successful response gives the id for
            ' the next chunk and for the commit.
            Dim uploadId As String = ""
            Dim filesize As Integer = CInt(New IO.FileInfo(filepath).Length)

            Dim fileName As String

            Using fs As New IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim position As Integer = 0
                Dim chunkSize As Integer = 64000
                Dim fileBuffer As Byte() = New Byte(chunkSize - 1) {}
                Dim readed As Integer = 0

                Do
                    ' For a 150000-byte file the three reads return 64000, 64000 and 22000 bytes,
                    ' and the short last read ends the loop.
                    Dim nextSize = readed + chunkSize
                    Dim toRead = chunkSize

                    If nextSize > filesize Then
                        toRead = filesize - readed
                    End If
                    fileBuffer = New Byte(toRead - 1) {}
                    fs.Seek(position, IO.SeekOrigin.Begin)
                    readed = fs.Read(fileBuffer, 0, toRead)
                    ' Trimming to the bytes actually read keeps zero padding out of the base64
                    ' text.
                    Array.Resize(fileBuffer, readed)
                    position = position + readed

                    Dim chunk As String = Convert.ToBase64String(fileBuffer)
                    Dim apiResp As API.chunkUploadResponse = uploadAPI.uploadChunk(uploadId, localSettings.token, "-", "base64chunk=" & chunk, False)

                    ' Si hay que actualizar la barra de progreso
                    Dim d As New callBack(AddressOf updateProgressBar)
                    Dim done As Double = position / filesize
                    ' Invoke waits for the bar update before the next chunk is read.
                    Me.Invoke(d, New Object() {done * 100})

                    If apiResp.success Then
                        uploadId = apiResp.upload_id
                    Else
                        MsgBox(apiResp.errorMessage)
                        ' This skips the commit for this file and for every file after it.
                        Exit Sub
                    End If
                Loop While readed >= chunkSize
            End Using

            ' Si obtenemos más de un fichero para el iPad...
            fileName = New IO.FileInfo(filepath).Name

            uploadAPI.commitChunkedUpload(uploadId, localSettings.token, "-", fileName, tabletName, False)
        Next
    End Sub

    ''' <summary>
    ''' Matches the parameterless Close so sendAction can invoke it on the UI thread.
    ''' </summary>
    Delegate Sub closecallBack()
End Class
