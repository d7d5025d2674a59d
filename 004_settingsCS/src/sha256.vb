Imports System.Security.Cryptography
Imports System.Text

Public Class sha256
    ''' <summary>
    ''' Calcula el hash SHA-256 de un string, en hexadecimal
    ''' </summary>
    Public Shared Function GetShaHash(ByVal input As String) As String
        Using shaHash As HashAlgorithm = Security.Cryptography.SHA256.Create()
            Dim data As Byte() = shaHash.ComputeHash(UTF8Encoding.UTF8.GetBytes(input))
            Dim sBuilder As New StringBuilder()
            For i As Integer = 0 To data.Length - 1 Step 1
                sBuilder.Append(data(i).ToString("x2"))
            Next
            Return sBuilder.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Calcula el hash SHA-256 del string seguido de la sal
    ''' </summary>
    Public Shared Function GetShaHash(ByVal input As String, ByVal salt As String) As String
        Return GetShaHash(input & salt)
    End Function

    Public Shared Function GetFileSha(ByVal filePath As String) As String
        Using shaObj As HashAlgorithm = Security.Cryptography.SHA256.Create(), fileCheckSum As New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
            Dim returnValue As New Text.StringBuilder
            For Each subResult In shaObj.ComputeHash(fileCheckSum)
                returnValue.Append(String.Format("{0:X2}", subResult))
            Next subResult
            Return returnValue.ToString
        End Using
    End Function

End Class
