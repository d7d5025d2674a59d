Imports System.IO

''' <summary>
''' Appends notes and errors, each with its date, to log.txt in the local application data folder.
''' </summary>
Public Class log

    Public Shared ReadOnly Property logFilePath As String =
        Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "settingsCS", "log.txt")

    Public Shared Sub Anotacion(ByVal text As String)
        Try
            SyncLock GetType(log)
                Directory.CreateDirectory(Path.GetDirectoryName(logFilePath))
                File.AppendAllText(logFilePath, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text & vbNewLine)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub Anotacion(ByVal ex As Exception)
        Anotacion(ex.ToString)
    End Sub

End Class
