Imports System.IO
Imports System.Threading
Imports IxneNix.API_GARRITO

''' <summary>
''' Uploads the given files on a worker thread and tags each one. It makes sure the ETPrinter
''' collection exists, then deletes the local files that reached the server and closes.
''' </summary>
Public Class uploadForm

    Public Delegate Sub callBack(params As Object)
    Public Delegate Sub closecallBack()
    Public Property filepaths As New List(Of String)
    ''' <summary>The files that reached the server: only these are deleted.</summary>
    Private uploadedPaths As New List(Of String)

    Sub New(pPaths As List(Of String))
        ' La llamada a InitializeComponent() es necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        filepaths = pPaths
    End Sub


    Private Sub uploadForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.Label1.Text = "Cargando en ET Documental"
        Dim t = New Thread(AddressOf Me.sendAction)
        t.Start()

    End Sub

    Private Sub sendAction()
        ' This is true here because the form is shown before the thread starts. Called on the UI
        ' thread, it would do nothing.
        If Me.InvokeRequired Then
            startUploadFDoc(filepaths)
            ' A file whose upload failed, and those after it, stay on disk.
            For Each path In uploadedPaths
                File.Delete(path)
            Next
            Dim d As New closecallBack(AddressOf Close)
            Me.Invoke(d)
        End If
    End Sub

    ''' <summary>
    ''' The first call switches the bar from marquee to continuous. Values above 100 are clamped.
    ''' </summary>
    Private Sub updateProgressBar(params As Object)
        Dim percent As Double = CDbl(params)
        If percent > 100 Then percent = 100
        Me.ProgressBar1.Style = ProgressBarStyle.Continuous
        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Value = percent
    End Sub

    Private Sub startUploadFDoc(filepaths As List(Of String))
        Dim objUploadFiles As New upload
        Dim objMetadata As New metadata
        Dim objFileActions As New fileActions
        Dim documentsSaved As New List(Of gdFileInfo)

        For Each path In filepaths

            Dim uploadId As String = ""
            ' CInt throws OverflowException for files larger than Integer.MaxValue bytes.
            Dim totalSize As Integer = CInt(New FileInfo(path).Length)
            Dim rgfBuffer() As Byte
            Dim intChunkSize As Integer

            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim intByteOffset As Integer = 0
                intChunkSize = 64 * 1000
                rgfBuffer = New [Byte](intChunkSize - 1) {}
                Dim intBytesRead As Integer = 0

                ' Chunks are 64,000 bytes, and the loop stops at the first shorter read. A
                ' 200,000-byte file goes as 64,000 three times, then 8,000. At an exact multiple
                ' of 64,000, the last pass reads 0 bytes and sends an empty chunk.
                Do
                    Dim lastByteAdded As Integer = intBytesRead + intChunkSize
                    Dim CuantoQuedaPorLeer As Integer = intChunkSize
                    If (lastByteAdded > totalSize) Then 'si el cuanto leemos nos llevaramos mas de lo que queda, pues leemos solo hasta donde queda.
                        CuantoQuedaPorLeer = totalSize - intBytesRead
                    End If
                    'Redimensiona el búfer.
                    rgfBuffer = New [Byte](CuantoQuedaPorLeer - 1) {}
                    fs.Seek(intByteOffset, SeekOrigin.Begin)
                    'Lee el siguiente bloque en bytes.
                    intBytesRead = fs.Read(rgfBuffer, 0, CuantoQuedaPorLeer)
                    Array.Resize(rgfBuffer, intBytesRead)
                    'Incrementa el desplazamiento de bytes mediante la cantidad de bytes leídos realmente.
                    intByteOffset = intByteOffset + intBytesRead
                    'Convierta el búfer en la forma de cadena para poder pasarlo
                    'en la llamada de función del servicio web.
                    Dim base64Chunk As String = System.Convert.ToBase64String(rgfBuffer)

                    'Llame a nuestro servicio web para cargar los datos del byte.
                    Dim objResponse As chunkUploadResponse = objUploadFiles.uploadChunk(
                        uploadId,
                        localSettings.OTLK_selectedCompanyId,
                        localSettings.token,
                        localSettings.computerId,
                        "es",
                        "base64chunk=" & base64Chunk,
                        False
                        )
                    'Si el servicio web ha sido satisfactoriamente concluido.
                    '    - Guarde el id que regresó. Este id es utilizado en las llamadas posteriores del servicio web.
                    'Else
                    '    - Notifique al usuario que ocurrió un error y/o timeout durante la carga de archivos.
                    Dim d As New callBack(AddressOf Me.updateProgressBar)
                    ' Progress is per file: 128,000 of 200,000 bytes gives 64, and an empty file is
                    ' whole at once. It is posted before the response is checked.
                    Dim progress As Double = If(totalSize = 0, 1, intByteOffset / totalSize)
                    Me.Invoke(d, New Object() {(progress * 100)})
                    ' The first chunk goes out with an empty id. Each success returns the id used
                    ' by the next chunk and by the commit.
                    If (objResponse.success = True) Then
                        uploadId = objResponse.upload_id
                    Else
                        MsgBox(objResponse.errorMessage)
                        ' This skips the remaining files and the commit, but the collection check
                        ' below still runs.
                        GoTo fin
                    End If
                Loop While (intBytesRead >= intChunkSize)

            End Using
            'Llamada final al servicio web con el "Commit"...
            Dim commitResponse As basicResponse = objUploadFiles.commitChunkedUpload(
                        uploadId,
                        localSettings.token,
                        localSettings.computerId,
                        localSettings.OTLK_selectedCompanyId,
                        "es",
                        New FileInfo(path).Name,
                        False
                        )
            ' A failed commit stops as a failed chunk does, before the newest document is tagged.
            If Not commitResponse.success Then
                MsgBox(commitResponse.errorMessage)
                GoTo fin
            End If
            uploadedPaths.Add(path)

            'Comprobamos que se ha subido correctamente el documento
            Dim objDocument As metadataListResponse = objMetadata.getUserDocuments(
                    localSettings.userName,
                    localSettings.token,
                    localSettings.computerId,
                    localSettings.OTLK_selectedCompanyId,
                    1,
                    0,
                    "es",
                    False
                    )
            If objDocument.success Then
                Dim docToTag As gdFileInfo = objDocument.metadata.Item(0)
                documentsSaved.Add(docToTag)

                ''Recuperamos los tags del documento actual
                Dim tags As String = getCurrentTagsSeparatedByComma(docToTag)
                ' With tags "a,b" this sends "a,b,ETPrinter," plus the user name. With no tags,
                ' the string starts with a comma.
                tags += ",ETPrinter," + localSettings.userName
                ''Tegueamos el tag ETPRinter para poder hacerlo agrupación más tarde
                objFileActions.tagFiles(
                     localSettings.token,
                     localSettings.computerId,
                     "es",
                     docToTag.fileId.ToString,
                     tags,
                     localSettings.OTLK_selectedCompanyId,
                     False
                     )
            End If


        Next
fin:


        ''llegado a este punto hay que mirar si tiene la colección de ETPrinter... creamos una nueva si no existe y agregamos los documentos
        ''por cada uno de los ficheros enviados en este lote
        ''buscamos primero la colección ETPrinter, si no la encontramos la creamos
        Dim objUsers As New users
        Dim user As userWithOptions = objUsers.getUserByToken(localSettings.token, localSettings.computerId, "es", False).user
        ' A session the server refuses has no user, and no collections to look at.
        If user Is Nothing Then Exit Sub
        Dim objSmartCollections As New collections
        Dim lstSmartCollections As List(Of smartCollection) = objSmartCollections.getUserSmartCollections(
                        localSettings.OTLK_selectedCompanyId,
                        user.info.idUser.ToString,
                        localSettings.token,
                        localSettings.computerId,
                        "es",
                        99,
                        0,
                        "",
                        False
                        ).value

        ' Only the criteria uses this variable. The search and the new name use the literal, so
        ' renaming means changing all three.
        Dim nameCollectionToFind As String = "ETPrinter"

        If lstSmartCollections IsNot Nothing AndAlso lstSmartCollections.Find(Function(x) x.name = "ETPrinter") Is Nothing Then
            objSmartCollections.addSmartCollection(
                    localSettings.token,
                    localSettings.computerId,
                    "es",
                    "ETPrinter",
                    user.info.idUser.ToString,
                    localSettings.OTLK_selectedCompanyId,
                    "[{""beginParenthesis"":""0"",""criteriaType"":""0"",""criteriaValue"":""" & nameCollectionToFind & """,""endParenthesis"":""0"",""andOr"":""0""}]",
                    "",
                    False
                )
        End If

        ' Shown from the worker thread, it blocks that thread, so file deletion and closing wait
        ' until it is dismissed. It is shown only when every file reached the server.
        If uploadedPaths.Count = filepaths.Count Then
            MessageBox.Show("El documento se ha guardado correctamente en ET Documental")
        End If

    End Sub

    ''' <summary>
    ''' Joins the 15 tag fields with commas and collapses repeated commas. It then cuts at the last
    ''' comma, which drops that comma and any text after it. At least one comma always remains, so
    ''' LastIndexOf never returns -1.
    ''' </summary>
    Private Function getCurrentTagsSeparatedByComma(file As gdFileInfo) As String
        Dim tags As String = file.tag1 + "," + file.tag2 + "," + file.tag3 + "," + file.tag4 + "," + file.tag5 +
            "," + file.tag6 + "," + file.tag7 + "," + file.tag8 + "," + file.tag9 + "," + file.tag10 +
            "," + file.tag11 + "," + file.tag12 + "," + file.tag13 + "," + file.tag14 + "," + file.tag15
        ''Eliminamos toda las posibles comas duplicadas
        For cuenta As Integer = 0 To 16
            tags = tags.Replace(",,", ",")
        Next
        ''Ultima coma sobrante borrada
        tags = tags.Substring(0, tags.LastIndexOf(","))
        Return tags
    End Function

End Class
