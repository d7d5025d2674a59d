Imports System.Net
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.X509

' Stand-in for the iText 5 signing helpers (iTextSharp.text.pdf.security) that the
' iTextSharp.LGPLv2.Core port lacks. The signing and the CRL parsing are BouncyCastle's.
Namespace iTextSharp.text.pdf.security

    ''' <summary>Signs with a private key, as SHA-256withRSA for example.</summary>
    Public Class PrivateKeySignature
        Implements IExternalSignature

        Private ReadOnly privateKey As ICipherParameters
        Private ReadOnly hashAlgorithm As String
        Private ReadOnly encryptionAlgorithm As String

        Public Sub New(ByVal privateKey As ICipherParameters, ByVal hashAlgorithm As String)
            Me.privateKey = privateKey
            Me.hashAlgorithm = DigestAlgorithms.GetDigest(DigestAlgorithms.GetAllowedDigests(hashAlgorithm))
            If TypeOf privateKey Is RsaKeyParameters Then
                encryptionAlgorithm = "RSA"
            ElseIf TypeOf privateKey Is DsaKeyParameters Then
                encryptionAlgorithm = "DSA"
            Else
                encryptionAlgorithm = "ECDSA"
            End If
        End Sub

        Public Function GetHashAlgorithm() As String Implements IExternalSignature.GetHashAlgorithm
            Return hashAlgorithm
        End Function

        Public Function GetEncryptionAlgorithm() As String Implements IExternalSignature.GetEncryptionAlgorithm
            Return encryptionAlgorithm
        End Function

        Public Function Sign(ByVal message As Byte()) As Byte() Implements IExternalSignature.Sign
            Dim signer As ISigner = SignerUtilities.GetSigner(hashAlgorithm & "with" & encryptionAlgorithm)
            signer.Init(True, privateKey)
            signer.BlockUpdate(message, 0, message.Length)
            Return signer.GenerateSignature()
        End Function
    End Class

    ''' <summary>
    ''' Downloads the certificate revocation lists from the given addresses, or from those the
    ''' certificates of a chain name.
    ''' </summary>
    Public Class CrlClientOnline
        Implements ICrlClient

        Private ReadOnly urls As New List(Of String)

        Public Sub New(ByVal ParamArray crlUrls As String())
            urls.AddRange(crlUrls)
        End Sub

        Public Sub New(ByVal chain As X509Certificate())
            For Each certificate As X509Certificate In chain
                Dim url As String = CertificateUtil.GetCrlUrl(certificate)
                If Not String.IsNullOrEmpty(url) Then urls.Add(url)
            Next
        End Sub

        Public Function GetEncoded(ByVal checkCert As X509Certificate, ByVal url As String) As ICollection(Of Byte()) Implements ICrlClient.GetEncoded
            Dim crls As New List(Of Byte())
            For Each crlUrl As String In If(String.IsNullOrEmpty(url), urls, New List(Of String) From {url})
                Using client As New WebClient
                    Dim crl As Byte() = client.DownloadData(crlUrl)
                    crls.Add(New X509CrlParser().ReadCrl(crl).GetEncoded())
                End Using
            Next
            Return crls
        End Function
    End Class

End Namespace
