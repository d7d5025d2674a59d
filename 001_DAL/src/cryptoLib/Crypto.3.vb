Imports System.IO
Imports System.Security.Cryptography

Namespace cryptoLib
Partial Public Class Crypto

    ''' <summary>
    ''' Creates a hash of the specified file and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashFileToBase64String(ByVal file As String) As String

        Return HashFileToBase64String(file, Nothing, 0)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified file and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashFileToBase64String(ByVal file As String, _
                                           ByVal provider As HashAlgorithm) As String

        Return HashFileToBase64String(file, provider, 0)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified file and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <param name="bufferSize">The buffer size to use when creating the hash value.  This value is in Kilobytes.</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashFileToBase64String(ByVal file As String, _
                                           ByVal provider As HashAlgorithm, _
                                           ByVal bufferSize As Integer) As String

        If bufferSize = 0 Then
            bufferSize = 256
        End If

        If file Is Nothing OrElse file = "" Then
            Throw New ArgumentNullException( _
                "file", "'file' should not be Nothing (null in C#) or String.Empty.")
        End If

        Dim inStream As FileStream

        inStream = New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None, _
                                  bufferSize * 1024 - 1)

        If provider Is Nothing Then
            provider = New SHA512Managed()
        End If

        Dim progress As Long
        Dim totalLength As Long

        Dim buffer1() As Byte = New Byte(bufferSize * 1024 - 1) {}
        Dim buffer2() As Byte = New Byte(bufferSize * 1024 - 1) {}
        Dim byteCount As Integer


        Dim eventArgs As CryptoEventArgs

        eventArgs = New CryptoEventArgs()
        eventArgs.StartTimeInternal = Now

        totalLength = inStream.Length
        eventArgs.BytesTotalInternal = totalLength

        While progress < totalLength
            byteCount = inStream.Read(buffer1, 0, buffer1.Length)
            progress += byteCount
            eventArgs.BytesDoneInternal = progress

            If progress <> totalLength Then
                provider.TransformBlock(buffer1, 0, byteCount, buffer2, 0)
            Else
                provider.TransformFinalBlock(buffer1, 0, byteCount)
            End If

            eventArgs.EndTimeInternal = Now

            RaiseEvent CryptoProgress(Me, eventArgs)

            If eventArgs.Cancel Then
                Exit While
            End If

        End While

        inStream.Close()

        Dim hash As String

        If eventArgs.Cancel = False Then
            hash = Convert.ToBase64String(provider.Hash)
        End If

        provider.Clear()

        eventArgs.EndTimeInternal = Now

        RaiseEvent CryptoCompleted(Me, eventArgs)

        eventArgs.Dispose()

        Return hash

    End Function

End Class
End Namespace
