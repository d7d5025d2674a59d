Imports System.IO

Namespace cryptoLib
''' <summary>
''' Opens a file for a secure overwrite: written through to disk, with no other reader or writer,
''' and closed again on Dispose.
''' </summary>
Public Class Files
    Implements IDisposable

    Private stream As FileStream

    Public Function OpenFileForSecureOverwrite(ByVal path As String) As FileStream
        stream = New FileStream(path, FileMode.Open, FileAccess.Write, FileShare.None, 4096, FileOptions.WriteThrough)
        Return stream
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If stream IsNot Nothing Then stream.Dispose()
    End Sub

End Class
End Namespace
