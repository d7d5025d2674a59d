Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Math
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.Tsp
Imports Org.BouncyCastle.Utilities.Collections
Imports Org.BouncyCastle.X509

''' <summary>
''' Stand-in for a certification authority's CRL and an RFC 3161 timestamp server: its own key and
''' certificate sign an empty revocation list and the timestamp tokens (BouncyCastle's work).
''' </summary>
Public Class TimestampAuthority

    Private ReadOnly keys As AsymmetricCipherKeyPair
    Public ReadOnly Property certificate As X509Certificate
    Public ReadOnly Property crl As Byte()
    Private serial As Long = 1

    Public Sub New()
        Dim generator As New RsaKeyPairGenerator()
        generator.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
        keys = generator.GenerateKeyPair()
        Dim name As New X509Name("CN=Stand-in TSA")
        Dim certificateGenerator As New X509V3CertificateGenerator()
        certificateGenerator.SetSerialNumber(BigInteger.One)
        certificateGenerator.SetIssuerDN(name)
        certificateGenerator.SetSubjectDN(name)
        certificateGenerator.SetNotBefore(Date.UtcNow.AddDays(-1))
        certificateGenerator.SetNotAfter(Date.UtcNow.AddYears(5))
        certificateGenerator.SetPublicKey(keys.Public)
        certificateGenerator.AddExtension(X509Extensions.ExtendedKeyUsage, True, New ExtendedKeyUsage(KeyPurposeID.id_kp_timeStamping))
        Dim signer As New Asn1SignatureFactory("SHA256WithRSA", keys.Private)
        certificate = certificateGenerator.Generate(signer)
        Dim crlGenerator As New X509V2CrlGenerator()
        crlGenerator.SetIssuerDN(name)
        crlGenerator.SetThisUpdate(Date.UtcNow)
        crlGenerator.SetNextUpdate(Date.UtcNow.AddDays(7))
        crl = crlGenerator.Generate(signer).GetEncoded()
    End Sub

    ''' <summary>Answers a DER timestamp request with a DER timestamp response.</summary>
    Public Function respond(ByVal request As Byte()) As Byte()
        Dim timeStampRequest As New TimeStampRequest(request)
        Dim tokenGenerator As New TimeStampTokenGenerator(keys.Private, certificate, TspAlgorithms.Sha256, "1.2.3.4")
        tokenGenerator.SetCertificates(CollectionUtilities.CreateStore(New List(Of X509Certificate) From {certificate}))
        Dim responseGenerator As New TimeStampResponseGenerator(tokenGenerator, TspAlgorithms.Allowed)
        serial += 1
        Return responseGenerator.Generate(timeStampRequest, BigInteger.ValueOf(serial), Date.UtcNow).GetEncoded()
    End Function

End Class
