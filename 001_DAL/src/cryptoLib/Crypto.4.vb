Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Namespace cryptoLib
Partial Public Class Crypto

    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String)

        OverwriteFile(file, 0, True)

    End Sub

    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="bufferSize">The buffer size to use when overwriting the file.  This value is in Kilobytes.</param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String, _
                             ByVal bufferSize As Integer)

        OverwriteFile(file, bufferSize, True)

    End Sub

    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="deleteFile"></param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String, _
                             ByVal deleteFile As Boolean)

        OverwriteFile(file, 0, deleteFile)

    End Sub

    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="bufferSize">The buffer size to use when overwriting the file.  This value is in Kilobytes.</param>
    ''' <param name="deleteFile"></param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String, _
                             ByVal bufferSize As Integer, _
                             ByVal deleteFile As Boolean)

        If bufferSize = 0 Then
            bufferSize = 256
        End If

        If file Is Nothing OrElse file = "" Then
            Throw New ArgumentNullException( _
                "file", "'file' should not be Nothing (null in C#) or String.Empty.")
        End If

        Dim secureFiles As Files = Nothing
        Dim outStream As FileStream

        If deleteFile Then
            secureFiles = New Files
            outStream = secureFiles.OpenFileForSecureOverwrite(file)
        Else
            outStream = New FileStream(file, FileMode.Open, FileAccess.Write, FileShare.None, bufferSize)
        End If

        If outStream Is Nothing Then
            Throw New IOException("The file could not be opened for overwriting.")
        End If

        Dim rng As RandomNumberGenerator = RandomNumberGenerator.Create()

        Dim progress As Long
        Dim totalLength As Long

        Dim buffer(bufferSize * 1024 - 1) As Byte

        Dim eventArgs As CryptoEventArgs

        eventArgs = New CryptoEventArgs()
        eventArgs.StartTimeInternal = Now

        totalLength = outStream.Length
        eventArgs.BytesTotalInternal = totalLength

        While progress < totalLength
            If totalLength - progress < buffer.Length Then
                buffer = New Byte(Convert.ToInt32(totalLength - progress - 1)) {}
            End If

            rng.GetBytes(buffer)
            outStream.Write(buffer, 0, buffer.Length)

            progress += buffer.Length
            eventArgs.BytesDoneInternal = progress

            eventArgs.EndTimeInternal = Now

            RaiseEvent CryptoProgress(Me, eventArgs)

            If eventArgs.Cancel Then
                Exit While
            End If

        End While

        outStream.Close()
        If (secureFiles IsNot Nothing) Then
            secureFiles.Dispose()
        End If

        If deleteFile AndAlso Not eventArgs.Cancel Then
            System.IO.File.Delete(file)
        End If

        eventArgs.EndTimeInternal = Now

        RaiseEvent CryptoCompleted(Me, eventArgs)

        eventArgs.Dispose()

    End Sub


End Class
End Namespace
