Imports System.Security.Cryptography
Imports System.Text

Public Class md5Class
    ''' <summary>
    ''' Calcula el hash MD5 de un string
    ''' </summary>
    ''' <param name="input">String a hashear</param>
    Public Shared Function GetMd5Hash(ByVal input As String) As String
        ' Hashes the UTF-8 bytes of input and returns 32 lowercase hex characters, two per byte
        ' through the "x2" format.
        Using md5Hash As MD5 = MD5.Create()
            Dim data As Byte() = md5Hash.ComputeHash(UTF8Encoding.UTF8.GetBytes(input))

            Dim sBuilder As New StringBuilder()

            For i As Integer = 0 To data.Length - 1 Step 1
                sBuilder.Append(data(i).ToString("x2"))
            Next
            Return sBuilder.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Streams the file with an 8192-byte buffer, allowing other readers, and returns 32 uppercase
    ''' hex characters, so for the same bytes its output differs in case from GetMd5Hash; compare
    ''' case-insensitively when mixing them.
    ''' </summary>
    Public Shared Function GetFileMD5(ByVal filePath As String) As String
        Dim md5Obj = New Security.Cryptography.MD5CryptoServiceProvider()
        Dim FileCheckSum As IO.FileStream
        FileCheckSum = New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)

        md5Obj.ComputeHash(FileCheckSum)
        FileCheckSum.Close()

        ' Hash is only filled once ComputeHash has run.
        Dim result = md5Obj.Hash
        Dim returnValue As New Text.StringBuilder

        For Each subResult In result
            returnValue.Append(String.Format("{0:X2}", subResult))
        Next subResult
        Return returnValue.ToString
    End Function

End Class
