Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Text encryption in the scheme of DAL's cryptoLib.Crypto.EncryptBytes: Rijndael with a 256-bit
''' block, the key taken from the SHA-512 of the password and a blank IV, so the same text and key
''' always give the same Base64 output.
''' </summary>
Public Class Encrypt

    Private Const defaultKey As String = "settingsCS.Encrypt"

    Public Shared Function EncryptText(ByVal text As String) As String
        Return EncryptText(text, defaultKey)
    End Function

    Public Shared Function EncryptText(ByVal text As String, ByVal key As String) As String
        Using provider = createProvider(key), encryptor = provider.CreateEncryptor()
            Dim data = Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Shared Function DecryptText(ByVal text As String) As String
        Return DecryptText(text, defaultKey)
    End Function

    Public Shared Function DecryptText(ByVal text As String, ByVal key As String) As String
        Using provider = createProvider(key), decryptor = provider.CreateDecryptor()
            Dim data = Convert.FromBase64String(text)
            Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Private Shared Function createProvider(ByVal key As String) As SymmetricAlgorithm
        Dim provider As New RijndaelManaged()
        provider.BlockSize = provider.LegalBlockSizes(0).MaxSize
        Dim hash(provider.LegalKeySizes(0).MaxSize \ 8 - 1) As Byte
        Using sha = New SHA512Managed()
            Array.Copy(sha.ComputeHash(Encoding.ASCII.GetBytes(key)), hash, hash.Length)
        End Using
        provider.Key = hash
        provider.IV = New Byte(provider.BlockSize \ 8 - 1) {}
        Return provider
    End Function

End Class
