Imports System.IO

''' <summary>
''' Persistent key/value store for one scope. The values are kept as one serialized dictionary in a
''' settings file inside the scope's folder, and the file is read again on each access so that
''' other processes see the changes.
''' </summary>
Public Class settingsHandler

    Private ReadOnly settingsFilePath As String

    Private Sub New(ByVal folder As String)
        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        settingsFilePath = Path.Combine(folder, "settings.dat")
    End Sub

    Public Shared ReadOnly Property defaultInLocalApplicationData As settingsHandler
        Get
            Return New settingsHandler(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "settingsCS"))
        End Get
    End Property

    Public Shared ReadOnly Property defaultInCommonApplicationData As settingsHandler
        Get
            Return New settingsHandler(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "settingsCS"))
        End Get
    End Property

    ''' <summary>
    ''' The store that the document server's desktop programs keep in the common folder ETBox,
    ''' in the subfolder appName when one is given.
    ''' </summary>
    Public Shared Function defaultInCommonApplicationDataFromETBox(ByVal appName As String) As settingsHandler
        Return New settingsHandler(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ETBox", appName))
    End Function

    Private Function readAll() As Dictionary(Of String, Object)
        If File.Exists(settingsFilePath) Then
            Dim text = File.ReadAllText(settingsFilePath)
            If text <> "" Then Return serializer.stringToObject(text)
        End If
        Return New Dictionary(Of String, Object)
    End Function

    Public Function getValue(ByVal key As String, ByVal defaultValue As Object) As Object
        SyncLock GetType(settingsHandler)
            Dim values = readAll()
            If values.ContainsKey(key) Then Return values(key)
            Return defaultValue
        End SyncLock
    End Function

    Public Sub setValue(ByVal key As String, ByVal value As Object)
        SyncLock GetType(settingsHandler)
            Dim values = readAll()
            values(key) = value
            File.WriteAllText(settingsFilePath, serializer.objectToString(values))
        End SyncLock
    End Sub

    Public Sub deleteAllSettings()
        SyncLock GetType(settingsHandler)
            If File.Exists(settingsFilePath) Then File.Delete(settingsFilePath)
        End SyncLock
    End Sub

End Class
