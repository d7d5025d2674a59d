Imports System.IO
Imports System.Web.Script.Serialization

''' <summary>
''' Asks the API server for the newest version. When it is newer than this one it is downloaded
''' beside this program, its MD5 checked, and started with updatepath=this program, which it
''' overwrites; this process then ends.
''' </summary>
Public Class updateManager

    Public Shared Sub checkUpdates()
        Dim info As updateInfo = getUpdateInfo()
        If info Is Nothing OrElse info.version <= My.Application.Info.Version Then Exit Sub

        Dim downloadedPath As String = Path.Combine(My.Application.Info.DirectoryPath, "update_" & info.name)
        Dim dp As New downloadProgress
        dp.Show()
        Dim completed As Boolean = False
        Dim downloadError As Exception = Nothing
        Using client As New MyWebClient
            AddHandler client.DownloadProgressChanged, Sub(sender, e) dp.setProgress(Math.Min(e.ProgressPercentage, 99))
            AddHandler client.DownloadFileCompleted, Sub(sender, e)
                                                         downloadError = e.Error
                                                         completed = True
                                                     End Sub
            client.DownloadFileAsync(New Uri(info.downloadUrl), downloadedPath)
            While Not completed
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        End Using
        dp.setProgress(100)

        If downloadError IsNot Nothing OrElse Not md5Class.GetFileMD5(downloadedPath).Equals(info.md5, StringComparison.OrdinalIgnoreCase) Then
            message.print("Error: la actualización descargada no es válida.")
            If File.Exists(downloadedPath) Then File.Delete(downloadedPath)
            Exit Sub
        End If

        message.print("Actualizando a la versión " & info.version.ToString)
        Process.Start(New ProcessStartInfo(downloadedPath, """updatepath=" & Application.ExecutablePath & """") With {.UseShellExecute = False})
        Application.Exit()
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Nothing when the server does not answer or has no update information.
    ''' </summary>
    Private Shared Function getUpdateInfo() As updateInfo
        Dim response As String = http.callRESTfunction(http.baseURL & "update/latest/", "GET")
        If response = "" Then Return Nothing
        Dim dict As Dictionary(Of String, Object) = New JavaScriptSerializer().DeserializeObject(response)
        If Not dict.ContainsKey("version") Then Return Nothing
        Return New updateInfo With {.name = dict("name"), .downloadUrl = dict("downloadUrl"), .version = New Version(CStr(dict("version"))), .md5 = dict("md5"), .changelog = dict("changelog")}
    End Function

End Class
