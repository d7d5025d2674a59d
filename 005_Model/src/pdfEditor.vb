Imports iTextSharp.text.pdf
Imports iTextSharp.text.pdf.security
Imports Org.BouncyCastle.X509
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Cms
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle
Imports System.util
Imports settingsCS.sha256
Imports settingsCS.Encrypt
Imports System.IO
Imports iTextSharp.text

Public Class pdfEditor
    ''' <summary>
    ''' Opens the PDF only to read its page count and the size of page 1; other pages may differ in
    ''' size and are not checked. The reader is closed when the Using block ends, after the result
    ''' is built.
    ''' </summary>
    Public Shared Function getPfdInfo(filePathInServer As String) As pdfInfo
        Dim infoResult As pdfInfo
        Using docReader As New PdfReader(filePathInServer)
            infoResult = New pdfInfo
            infoResult.numberOfPages = docReader.NumberOfPages
            infoResult.width = docReader.GetPageSize(1).Width
            infoResult.height = docReader.GetPageSize(1).Height
            Return infoResult
        End Using
    End Function

    ''' <summary>
    ''' Looks only at the last page. It extracts text inside the rectangle at (posx, posy) with the
    ''' given width and height. If nothing but whitespace is found, it moves the rectangle 10 units
    ''' up and searches again by recursion. PDF y grows upward, so a larger posy is higher on the
    ''' page.
    ''' </summary>
    Public Shared Function findYPositionOfNearestText(reader As PdfReader, posx As Integer, posy As Integer, width As Integer, height As Integer) As Integer
        Dim renderFilters(0) As iTextSharp.text.pdf.parser.RenderFilter
        Dim textExtractionStrategy As New iTextSharp.text.pdf.parser.LocationTextExtractionStrategy


        ' The filter passes on only text rendered inside this region, so the extraction strategy
        ' sees nothing else.
        renderFilters(0) = New iTextSharp.text.pdf.parser.RegionTextRenderFilter(New System.util.RectangleJ(posx, posy, width, height))
        Dim filteredTextExtractionStrategy As New iTextSharp.text.pdf.parser.FilteredTextRenderListener(textExtractionStrategy, renderFilters)
        Dim text As String = iTextSharp.text.pdf.parser.PdfTextExtractor.GetTextFromPage(reader, reader.NumberOfPages, filteredTextExtractionStrategy)
        ' The search stops at the top of the page, where no text above the point is left.
        If text.Trim = "" AndAlso posy < reader.GetPageSize(reader.NumberOfPages).Height Then
            ' Example on a page 842 high: starting at posy 830 with nothing found, the next tries
            ' are 840 and then 850. 850 is not below 842, so 850 is returned even with no text
            ' there. The result can therefore exceed the page height by less than 10.
            posy = findYPositionOfNearestText(reader, posx, posy + 10, width, height)
        End If
        Return posy
    End Function
    ''' <summary>
    ''' Runs the same search from a file path; it builds the reader and passes it on.
    ''' </summary>
    Public Shared Function findYPositionOfNearestText2(pdfPath As String, posx As Integer, posy As Integer, width As Integer, height As Integer) As Integer
        Return findYPositionOfNearestText(New PdfReader(pdfPath), posx, posy, width, height)
    End Function

    ''' <summary>
    ''' Signs at fixed slots with no prefix on the last page: x 60 and 700, both at y 200, each 375
    ''' by 150 before the halving in multipleSignPdf. A second slot whose image path is left empty
    ''' gets no signature.
    ''' </summary>
    Public Shared Function signPdf(pdfPath As String, signatureImagePath As String, signatureBase64Data As String, Optional signature2ImagePath As String = "", Optional signature2Base64Data As String = "", Optional signDigitally As Boolean = True) As String
        Return multipleSignPdf("", pdfPath, {signatureImagePath, signature2ImagePath}, {signatureBase64Data, signature2Base64Data}, {60, 700}, {200, 200}, 375, 150)
    End Function
    ''' <summary>
    ''' Adds one signature for each entry of signatureImagePaths, each as a new revision on top of
    ''' the previous one, and returns the path of &lt;name&gt;_signed.pdf beside the input. The
    ''' other arrays are read by the same index, so they must be at least as long as
    ''' signatureImagePaths, and so must pageNumbers when it is given.
    ''' </summary>
    Public Shared Function multipleSignPdf(prefixId As String, pdfPath As String, signatureImagePaths As String(), signaturesBase64Data As String(), xCoordinates As String(), yCoordinates As String(), sinatureWidth As Integer, signatureHeight As Integer,
                                            Optional pageNumbers As List(Of Integer) = Nothing, Optional isRevoking As Boolean = False) As String


        Dim inputPdfPath As String = pdfPath
        Dim originalFileName As String = New FileInfo(pdfPath).Name
        Dim parentDirectoryPath As String = Path.GetDirectoryName(pdfPath)
        Dim fileNameWithoutExtension As String = New FileInfo(pdfPath).Name.Replace(".pdf", "")
        ' The hash is taken once, from the unsigned input, so every signature records the same
        ' original hash rather than that of the revision it signs.
        Dim fileSHA As String = settingsCS.sha256.GetFileSha(pdfPath)
        ' Each intermediate revision gets a fresh GUID name in the same folder, so no pass writes
        ' over the file it is reading.
        Dim outputPdfPath As String = parentDirectoryPath & "\" & System.Guid.NewGuid.ToString & "_signed.pdf"
        Dim finalOutputPdfPath As String = parentDirectoryPath & "\" & fileNameWithoutExtension & "_signed.pdf"


        Dim signatureIdentifiers As New List(Of String)
        ' Without page numbers, every signature goes on the last page; a 5-page file with 2 images
        ' gives {5, 5}.
        If pageNumbers Is Nothing Then
            Using reader As New PdfReader(pdfPath)
                pageNumbers = Enumerable.Repeat(reader.NumberOfPages, signatureImagePaths.Count).ToList
            End Using
        End If
        For i As Integer = 0 To signatureImagePaths.Count - 1
            ' Example: prefix "" with x "60", y "200" on page 5 gives "-60-200-5". This identifier
            ' names the form field in Sign, so two signatures with the same prefix, coordinates
            ' and page get the same field name.
            Dim identifier As String = prefixId & "-" & xCoordinates(i).ToString & "-" & yCoordinates(i).ToString & "-" & pageNumbers(i).ToString
            signatureIdentifiers.Add(identifier)
        Next
        For i As Integer = 0 To signatureImagePaths.Count - 1
            Dim signatureImagePath As String = signatureImagePaths(i)
            Dim signatureBase64Data As String = signaturesBase64Data(i)
            ' Coordinates and sizes are all halved. With signPdf's values, the first slot gives x
            ' 30, y 100, width 187.5 and height 75. An odd value such as 201 halves to 100.5,
            ' which the Integer conversion rounds to the even 100.
            Dim imageWidth As Integer = xCoordinates(i) / 2
            Dim imageHeight As Integer = yCoordinates(i) / 2
            Dim signatureWidth As Double = sinatureWidth / 2
            Dim signatureHeight_ As Double = signatureHeight / 2
            ' An empty image path skips the slot entirely: no signature is added, and pdfPath
            ' stays on the latest revision.
            If signatureImagePath <> "" Then
                Using stream As Stream = New FileStream(path:=signatureImagePath, mode:=FileMode.Open, access:=FileAccess.Read, share:=FileShare.Read)
                    Dim image As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(stream)
                    Dim x As Integer = imageWidth
                    ' The box hangs below the given point. Continuing the example: y = 100 - 75 =
                    ' 25; x2 = 30 + 187.5 = 217.5, stored as 218; y2 = 25 + 75 = 100. The box is
                    ' (30, 25)-(218, 100).
                    Dim y As Integer = imageHeight - signatureHeight_
                    Dim x2 As Integer = x + signatureWidth
                    Dim y2 As Integer = y + signatureHeight_
                    Dim position As New iTextSharp.text.Rectangle(x, y, x2, y2)
                    Sign(pdfPath, outputPdfPath, "", "", "", True, signatureBase64Data, signatureIdentifiers(i), fileSHA, image, position, pageNumbers(i), isRevoking:=isRevoking, originalFileName:=originalFileName)
                    pdfPath = outputPdfPath 'las firmas se van acumulando en cada ciclo
                    outputPdfPath = parentDirectoryPath & "\" & System.Guid.NewGuid.ToString & "_signed.pdf"
                End Using
            End If
        Next
        ' A signed copy left by an earlier signing is replaced.
        File.Copy(pdfPath, finalOutputPdfPath, True)
        Try
            ' Removes the file the loop ended on, which is the original input when no slot had an
            ' image. Errors are swallowed, so the result path is still returned.
            File.Delete(pdfPath)
        Catch ex As Exception

        End Try

        Try
            ' The input file is deleted as well, so callers must not expect pdfPath to exist
            ' afterwards. Errors, including the file already being gone, are ignored.
            File.Delete(inputPdfPath)
        Catch ex As Exception

        End Try
        Return finalOutputPdfPath
    End Function
    ''' <summary>
    ''' These settings are read from appSettings when the class is first used. The built-in default
    ''' applies only when a key is absent; a key present with an empty value stays empty. Being
    ''' Shared, a change made at runtime applies to every later signature.
    ''' </summary>
    Public Shared Property certPass As String = If(Configuration.ConfigurationManager.AppSettings("pdfEditor.certPass"), "CERT_PASSWORD")
    Public Shared Property CRL_URL As String = If(Configuration.ConfigurationManager.AppSettings("pdfEditor.CRL_URL"), "http://www.cert.fnmt.es/crlsrep/CRL172.crl")
    Public Shared Property timestamp_URL As String = If(Configuration.ConfigurationManager.AppSettings("pdfEditor.timestamp_URL"), "http://timestamp.digicert.com")
    Public Shared Property certPath As String = If(Configuration.ConfigurationManager.AppSettings("pdfEditor.certPath"), "C:\inetpub\wwwotros\ET Firma API\auxiliar\GARTENEX.pfx")
    Public Shared Property tempCertDirectory As String = If(Configuration.ConfigurationManager.AppSettings("pdfEditor.tempCertDirectory"), "C:\inetpub\wwwotros\ET Firma API\auxiliar\certificados temp\")

    ''' <summary>
    ''' Signs inputPDF once into outputPDF. It works on a GUID-named copy of the certificate file
    ''' and loads its key and chain. It then adds a visible signature field in append mode and signs
    ''' detached with SHA-256, adding a timestamp and, when the certificate names a responder, an
    ''' OCSP response.
    ''' </summary>
    Private Shared Sub Sign(inputPDF As String, outputPDF As String, SigReason As String, SigContact As String, SigLocation As String, visible As Boolean, biometricDataBase64 As String, signatureIdentifier As String, fileSHA As String, Optional image As iTextSharp.text.Image = Nothing, Optional position As iTextSharp.text.Rectangle = Nothing, Optional pageNumber As Integer = -1, Optional isRevoking As Boolean = False, Optional originalFileName As String = "")
        ' tempCertDirectory is joined without a separator, so the setting must end with one.
        Dim tempCert As String = tempCertDirectory & System.Guid.NewGuid.ToString & ".pfx"
        If Not System.IO.Directory.Exists(tempCertDirectory) Then
            System.IO.Directory.CreateDirectory(tempCertDirectory)
        End If
        File.Copy(certPath, tempCert)

        Dim name As String = "signature " & signatureIdentifier
        Dim inputFilename As String = New FileInfo(inputPDF).Name
        ' Cert loads the PKCS#12 file when it is constructed, so a wrong password or an unreadable
        ' file throws here, before the PDF is opened.
        Dim cert As New Cert(tempCert, certPass)
        ' Creating the reader and the stamper
        Using reader As New PdfReader(inputPDF)
            ' The null character keeps the input's PDF version, Nothing keeps the temporary data
            ' in memory, and True appends the signature as an incremental update. Appending leaves
            ' earlier signatures in the file intact.
            Using output As New System.IO.FileStream(outputPDF, System.IO.FileMode.Create, FileAccess.Write), stamper As PdfStamper = PdfStamper.CreateSignature(reader, output, vbNullChar, Nothing, True)
                reader.Appendable = True


                ' -1 stands for the last page of this input.
                If pageNumber = -1 Then
                    pageNumber = reader.NumberOfPages
                End If
                Dim appearance As PdfSignatureAppearance = stamper.SignatureAppearance
                ' iText 5 draws only the appearance layers by default; the port needs to be told.
                appearance.Acro6Layers = True
                ' Layer2Text is blanked so that only the graphic shows. In revoking mode, the
                ' description instead carries "Revoco" and the current short date.
                appearance.Render = PdfSignatureAppearance.SignatureRender.GraphicAndDescription : appearance.Layer2Text = ""
                If isRevoking Then
                    appearance.Render = PdfSignatureAppearance.SignatureRender.GraphicAndDescription
                    appearance.Layer2Text = "Revoco " & vbNewLine & Now.ToShortDateString()
                End If
                ' Set signature appearance
                appearance.Reason = SigReason
                appearance.Location = SigLocation
                appearance.SignatureGraphic = image
                ' The field is named "signature " plus the identifier, so that name must not
                ' already exist in the document.
                appearance.SetVisibleSignature(position, pageNumber, name)

                ' The event adds custom entries to the signature dictionary, including the
                ' encrypted biometric data and the hash of the unsigned file.
                appearance.SignatureEvent = New signatureEvent(signatureIdentifier, biometricDataBase64, My.Application.Info.Version.ToString, fileSHA, originalFileName)
                ' Creating the signature 
                Dim pks As IExternalSignature = New PrivateKeySignature(cert.Akp, DigestAlgorithms.SHA256)
                ' An OCSP client is made only if the first certificate in the chain names a
                ' responder, with the chain's last certificate passed as the issuer. Otherwise
                ' Nothing is passed and no OCSP response is embedded.
                Dim ocspclient As IOcspClient = If(CertificateUtil.GetOcspUrl(cert.Chain(0)) Is Nothing, Nothing, New OcspClientBouncyCastle(cert.Chain(0), cert.Chain(cert.Chain.Length - 1), CertificateUtil.GetOcspUrl(cert.Chain(0))))
                Dim crlList As ICollection(Of ICrlClient) = New List(Of ICrlClient)
                Dim crlclient As New CrlClientOnline(cert.Chain)
                crlList.Add(New CrlClientOnline(CRL_URL))
                ' The timestamp service is contacted during signing, so signing needs network
                ' access to it.
                Dim tsaClient As ITSAClient = New TSAClientBouncyCastle(timestamp_URL)
                ' The iTextSharp port signs the revocation lists into the signed attributes but leaves them
                ' out of the CMS it writes, which breaks the signature; so they are not handed on.
                MakeSignature.SignDetached(appearance, pks, cert.Chain, Nothing, ocspclient, tsaClient, 0, CryptoStandard.CMS)
                stamper.Close()
                reader.Close()
            End Using
        End Using
        Try
            ' Removes the temporary certificate copy; a failed delete is ignored.
            File.Delete(tempCert)
        Catch ex As Exception

        End Try
    End Sub
End Class
''' <summary>
''' Hooked into the signature appearance. iText calls GetSignatureDictionary while it builds the
''' signature dictionary, so these entries fall inside the signed byte range.
''' </summary>
Public Class signatureEvent
    Implements iTextSharp.text.pdf.PdfSignatureAppearance.ISignatureEvent
    Public Property NEPTUNEPASS As String = "contraseña a depositar ante notario usando us sistema de croptografia asimetrico"
    Public Property signatureIdentifier As String
    Public Property biometricDataBase64 As String
    Public Property signatureAPIVersion As String
    Public Property originalSHA As String
    Public Property documentName As String

    Sub New(psignatureIdentifier As String, pbiometricDataBase64 As String, psignatureAPIVersion As String, poriginalSHA As String, pdocumentName As String)
        signatureIdentifier = psignatureIdentifier
        biometricDataBase64 = pbiometricDataBase64
        signatureAPIVersion = psignatureAPIVersion
        originalSHA = poriginalSHA
        documentName = pdocumentName
    End Sub
    Public Sub GetSignatureDictionary(sig As iTextSharp.text.pdf.PdfDictionary) Implements iTextSharp.text.pdf.PdfSignatureAppearance.ISignatureEvent.GetSignatureDictionary
        ' Now.Ticks counts local time in 100-nanosecond units. It goes into the hash and is also
        ' stored as signatureDateTicks, so the hash can be rebuilt from the stored Version,
        ' originalSHA, documentName and ticks plus the fixed suffix.
        Dim timeStamp As Long = Now.Ticks
        Dim validationHash As String = settingsCS.sha256.GetShaHash(signatureAPIVersion & originalSHA & documentName & timeStamp.ToString & "VALIDATION_SALT")
        sig.Put(New iTextSharp.text.pdf.PdfName("validationHash"), New PdfString(validationHash))
        ' The biometric data is encrypted with the validation hash as the key text, so decrypting
        ' it needs that same hash.
        sig.Put(New iTextSharp.text.pdf.PdfName("encryptedBiometric64"), New PdfString(settingsCS.Encrypt.EncryptText(biometricDataBase64, validationHash)))
        sig.Put(New iTextSharp.text.pdf.PdfName("Version"), New PdfString(signatureAPIVersion))
        sig.Put(New iTextSharp.text.pdf.PdfName("originalSHA"), New PdfString(originalSHA))
        sig.Put(New iTextSharp.text.pdf.PdfName("documentName"), New PdfString(documentName))
        sig.Put(New iTextSharp.text.pdf.PdfName("signatureDateTicks"), New PdfString(timeStamp.ToString))

    End Sub
End Class
''' <summary>
''' Holds a private key and certificate chain read from a PKCS#12 file. The constructors that take a
''' path load it at once; the empty one leaves Chain and Akp as Nothing.
''' </summary>
Class Cert
    Private m_chain() As X509Certificate
    Private m_akp As AsymmetricKeyParameter
    Public ReadOnly Property Chain() As X509Certificate()
        Get
            Return m_chain
        End Get
    End Property
    Public ReadOnly Property Akp() As AsymmetricKeyParameter
        Get
            Return m_akp
        End Get
    End Property
    Private m_path As String = ""
    Public ReadOnly Property Path() As String
        Get
            Return m_path
        End Get
    End Property
    Private m_password As String = ""
    Public Property Password() As String
        Get
            Return m_password
        End Get
        Set(ByVal cpassword As String)
            m_password = cpassword
        End Set
    End Property
    ''' <summary>
    ''' Reads Path and m_password, so both must be set first; setting Password after construction
    ''' does not reload the file.
    ''' </summary>
    Private Sub processCert()
        Dim keyAlias As String = Nothing
        Dim pk12 As Pkcs12Store
        Using certStream As New System.IO.FileStream(Path, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            pk12 = New Pkcs12StoreBuilder().Build() : pk12.Load(certStream, m_password.ToCharArray())
        End Using
        ' Takes the first alias that holds a key. If none does, keyAlias is left as the last alias
        ' visited.
        For Each entryAlias As Object In pk12.Aliases
            keyAlias = CStr(entryAlias)
            If pk12.IsKeyEntry(keyAlias) Then
                Exit For
            End If
        Next
        m_akp = pk12.GetKey(keyAlias).Key
        ' The chain is copied in store order, signer certificate first, which Sign relies on when
        ' it uses Chain(0).
        Dim ce() As X509CertificateEntry = pk12.GetCertificateChain(keyAlias)
        m_chain = New X509Certificate(ce.Length - 1) {}
        For k As Integer = 0 To ce.Length - 1
            m_chain(k) = ce(k).Certificate
        Next
    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Loads the store with an empty password.
    ''' </summary>
    Public Sub New(cpath As String)
        m_path = cpath
        processCert()
    End Sub
    Public Sub New(cpath As String, cpassword As String)
        m_path = cpath
        Password = cpassword
        processCert()
    End Sub

End Class
