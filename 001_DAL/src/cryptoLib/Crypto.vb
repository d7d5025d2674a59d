Imports System.Text
Imports System.Security.Cryptography


Namespace cryptoLib
Partial Public Class Crypto

    Public Function HashStringToBase64String( _
            ByVal value As String) As String

        Return HashStringToBase64String(value, Nothing)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified String value and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="value">A String to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashStringToBase64String( _
                    ByVal value As String, _
                    ByVal provider As HashAlgorithm) As String

        If value Is Nothing OrElse value = "" Then
            Throw New ArgumentNullException( _
        "value", "'value' should not be Nothing (null in C#) or String.Empty.")
        End If

        If provider Is Nothing Then
            provider = New SHA512Managed()
        End If

        Dim buffer As Byte()
        buffer = Encoding.ASCII.GetBytes(value)

        buffer = provider.ComputeHash(buffer)
        provider.Clear()

        Return Convert.ToBase64String(buffer)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified String value and returns the hash as an array of bytes.
    ''' </summary>
    ''' <param name="value">A String to hash.</param>
    ''' <returns>A hash (as an array of Bytes) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashStringToByteArray( _
            ByVal value As String) As Byte()

        Return HashStringToByteArray(value, Nothing)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified String value and returns the hash as an array of bytes.
    ''' </summary>
    ''' <param name="value">A String to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <returns>A hash (as an array of Bytes) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashStringToByteArray( _
                    ByVal value As String, _
                    ByVal provider As HashAlgorithm) As Byte()

        If value Is Nothing OrElse value = "" Then
            Throw New ArgumentNullException( _
        "value", "'value' should not be Nothing (null in C#) or String.Empty.")
        End If

        If provider Is Nothing Then
            provider = New SHA512Managed()
        End If

        Dim buffer As Byte()
        buffer = Encoding.ASCII.GetBytes(value)

        buffer = provider.ComputeHash(buffer)
        provider.Clear()

        Return buffer

    End Function

End Class
End Namespace
