Imports System.Timers
Imports System
Imports System.Security.Cryptography
Imports System.Xml
Imports System.IO
Imports System.Text

Public Class updater

    Public Interface updaterDelegate
        Sub didFinishDownload(ByVal downloadedFilesFolder As String, ByVal newVersion As Version, ByVal installAcionsFile As String)
        Sub didFailDownload(ByVal ex As Exception)
    End Interface

    Public Property delegateObj As updaterDelegate

    Public Sub New()

    End Sub

    Default Public ReadOnly Property unzipDestination(ByVal applicationname As String, ByVal tempFolder As String) As String
        Get
            Dim destination As String = tempFolder & applicationname & "\"

            If Not Directory.Exists(destination) Then
                Directory.CreateDirectory(destination)
            End If

            Return destination
        End Get
    End Property

    Public Sub downloadApplication(ByVal xmlUrl As String, ByVal currentProgramVersion As Version, ByVal tempFolder As String, ByVal destinationFolder As String)
        Try

            ' Se carga el archivo xml
            Dim document As New XmlDocument
            document.XmlResolver = Nothing
            document.Load(xmlUrl)

            ' Se obtienen los valores  del archivo
            Dim applicationName = document.SelectSingleNode("item/applicationName").InnerText
            Dim installActionsFile = document.SelectSingleNode("item/preInstallActions").InnerText
            Dim zipUrl = document.SelectSingleNode("item/url").InnerText
            Dim projectVersionStr = document.SelectSingleNode("item/version").InnerText
            Dim md5Value = document.SelectSingleNode("item/md5").InnerText

            Dim installPath = tempFolder & applicationName & projectVersionStr & ".zip"

            If File.Exists(installPath) Then
                File.Delete(installPath)
            End If

            If Directory.Exists(Me(applicationName, tempFolder)) Then
                Directory.Delete(Me(applicationName, tempFolder), True)
            End If

            ' Se crea la version
            Dim projectVersion = Version.Parse(projectVersionStr)

            If (projectVersion > currentProgramVersion) Then
                Using webClient As New System.Net.WebClient()

                    'Se descarga el zip
                    Dim dataBytes As Byte() = webClient.DownloadData(zipUrl)
                    File.WriteAllBytes(installPath, dataBytes)

                End Using

                If File.Exists(installPath) Then

                    If Not GetMD5(installPath) = md5Value Then
                        Throw New Exception("MD5 incorrecto")
                    Else
                        'Se descomprime el zip
                        unzip(installPath, Me(applicationName, tempFolder))
                    End If

                End If

                Me.delegateObj.didFinishDownload(Me(applicationName, tempFolder), projectVersion, installActionsFile)
            End If

        Catch ex As Exception
            Me.delegateObj.didFailDownload(ex)
        End Try
    End Sub

    Public Function GetMD5(filePath As String) As Object

        ' Step 1 initialize MD5 logic to be called
        Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()

        ' Step 2 read file to be stream
        Dim stream As FileStream = New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        ' Step 3 then do as you wish
        md5.ComputeHash(stream)

        ' Step 4 close stream
        stream.Close()

        ' Step 5 start hashing
        Dim hash As Byte() = md5.Hash

        ' Step 6 build the hexadecimal string
        Dim sb As StringBuilder = New StringBuilder()

        For Each item As Byte In hash
            sb.Append(String.Format("{0:X2}", item))
        Next

        ' Step 7 return result
        Return sb.ToString()
    End Function

    Private Sub unzip(ByVal zippedFilePath As String, ByVal destinationFolder As String)
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(zippedFilePath)
            For Each item As Ionic.Zip.ZipEntry In zip
                item.Extract(destinationFolder, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
            Next
        End Using
    End Sub

End Class
