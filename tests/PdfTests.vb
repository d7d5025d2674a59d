Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Model
Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Math
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.X509

Public Class PdfTests

    ''' <summary>A PDF with one line of text per page, at y = 400 on the last page.</summary>
    Private Shared Function makePdf(ByVal pages As Integer) As String
        Dim path = System.IO.Path.Combine(newFolder(), "contrato.pdf")
        Using output = File.Create(path)
            Dim document As New Document(PageSize.A4)
            Dim writer = PdfWriter.GetInstance(document, output)
            document.Open()
            For page As Integer = 1 To pages
                If page > 1 Then document.NewPage()
                Dim content = writer.DirectContent
                content.BeginText()
                content.SetFontAndSize(BaseFont.CreateFont(), 12)
                content.SetTextMatrix(100, 400)
                content.ShowText("Firma del paciente en la página " & page.ToString)
                content.EndText()
            Next
            document.Close()
        End Using
        Return path
    End Function

    Private Shared Function pngImage() As String
        Dim path = System.IO.Path.Combine(newFolder(), "firma.png")
        Using bitmap As New Drawing.Bitmap(60, 30)
            Using g = Drawing.Graphics.FromImage(bitmap)
                g.Clear(Drawing.Color.White)
                g.DrawLine(Drawing.Pens.Blue, 0, 0, 59, 29)
            End Using
            bitmap.Save(path, Drawing.Imaging.ImageFormat.Png)
        End Using
        Return path
    End Function

    ''' <summary>A self-signed certificate and its key in a PKCS#12 file, with password "clave".</summary>
    Private Shared Function makeCertificate() As String
        Dim generator As New RsaKeyPairGenerator()
        generator.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
        Dim keys = generator.GenerateKeyPair()
        Dim name As New X509Name("CN=Firmante de prueba")
        Dim certificateGenerator As New X509V3CertificateGenerator()
        certificateGenerator.SetSerialNumber(BigInteger.ValueOf(7))
        certificateGenerator.SetIssuerDN(name)
        certificateGenerator.SetSubjectDN(name)
        certificateGenerator.SetNotBefore(Date.UtcNow.AddDays(-1))
        certificateGenerator.SetNotAfter(Date.UtcNow.AddYears(1))
        certificateGenerator.SetPublicKey(keys.Public)
        Dim certificate = certificateGenerator.Generate(New Asn1SignatureFactory("SHA256WithRSA", keys.Private))
        Dim store = New Pkcs12StoreBuilder().Build()
        store.SetKeyEntry("firma", New AsymmetricKeyEntry(keys.Private), {New X509CertificateEntry(certificate)})
        Dim path = System.IO.Path.Combine(newFolder(), "firma.pfx")
        Using output = File.Create(path)
            store.Save(output, "clave".ToCharArray, New SecureRandom())
        End Using
        Return path
    End Function

    <Fact>
    Sub PdfInfo()
        Dim info = pdfEditor.getPfdInfo(makePdf(3))
        Assert.Equal(3, info.numberOfPages)
        Assert.Equal(595, info.width)
        Assert.Equal(842, info.height)
    End Sub

    <Fact>
    Sub NearestTextAboveAPoint()
        Dim path = makePdf(2)
        ' The text's glyphs span about y = 397 to 409; from y = 300 the region of height 20 moves
        ' up by 10 until it meets them.
        Assert.Equal(380, pdfEditor.findYPositionOfNearestText2(path, 100, 300, 200, 20))
        Assert.Equal(400, pdfEditor.findYPositionOfNearestText(New PdfReader(path), 100, 400, 200, 20))
        ' Above y = 500 there is no text: the search stops past the top of the page (842).
        Assert.Equal(850, pdfEditor.findYPositionOfNearestText(New PdfReader(path), 100, 500, 200, 20))
    End Sub

    <Fact>
    Sub SignsWithImageCmsAndTimestamp()
        Dim server As New StandIn.ApiServer(8793)
        server.Start()
        Try
            pdfEditor.certPath = makeCertificate()
            pdfEditor.certPass = "clave"
            pdfEditor.CRL_URL = server.crlURL
            pdfEditor.timestamp_URL = server.tsaURL
            pdfEditor.tempCertDirectory = newFolder() & System.IO.Path.DirectorySeparatorChar
            Dim pdf = makePdf(2)
            Dim originalSha = settingsCS.sha256.GetFileSha(pdf)
            Dim signed = pdfEditor.multipleSignPdf("p", pdf, {pngImage(), pngImage()}, {"biometria1", "biometria2"}, {"200", "600"}, {"300", "300"}, 200, 80, New List(Of Integer) From {1, 2})
            Assert.Equal(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(pdf), "contrato_signed.pdf"), signed.Replace("\", "/"))
            Assert.False(File.Exists(pdf))

            Dim reader As New PdfReader(signed)
            Dim fields = reader.AcroFields
            Dim names = fields.GetSignatureNames()
            Assert.Equal(2, names.Count)
            Assert.True(fields.SignatureCoversWholeDocument(names(1)))
            For Each name As String In names
                Dim pkcs7 = fields.VerifySignature(name)
                Assert.True(pkcs7.Verify())
                Assert.True(pkcs7.VerifyTimestampImprint())
                Assert.NotNull(pkcs7.TimeStampToken)
                Dim dictionary = fields.GetSignatureDictionary(name)
                Assert.Equal(originalSha, dictionary.GetAsString(New PdfName("originalSHA")).ToUnicodeString)
                Assert.Equal("contrato.pdf", dictionary.GetAsString(New PdfName("documentName")).ToUnicodeString)
                Dim ticks = dictionary.GetAsString(New PdfName("signatureDateTicks")).ToUnicodeString
                Dim validationHash = settingsCS.sha256.GetShaHash(dictionary.GetAsString(New PdfName("Version")).ToUnicodeString & originalSha & "contrato.pdf" & ticks & "VALIDATION_SALT")
                Assert.Equal(validationHash, dictionary.GetAsString(New PdfName("validationHash")).ToUnicodeString)
                Dim biometric = settingsCS.Encrypt.DecryptText(dictionary.GetAsString(New PdfName("encryptedBiometric64")).ToUnicodeString, validationHash)
                Assert.StartsWith("biometria", biometric)
            Next
            reader.Close()

            ' Signing a new contrato.pdf in the same folder replaces the earlier signed copy.
            File.Copy(makePdf(1), pdf)
            Dim oneSigned = pdfEditor.signPdf(pdf, pngImage(), "biometria")
            Assert.Equal(signed, oneSigned)
            Dim singleReader As New PdfReader(oneSigned)
            Assert.Single(singleReader.AcroFields.GetSignatureNames())
            singleReader.Close()
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Sub PrintsAPatientFormToPdf()
        Dim campos As New List(Of camposFormulario) From {
            New camposFormulario With {.titulo = "Consentimiento informado"},
            New camposFormulario With {.parrafo = String.Join(" ", Enumerable.Repeat("Texto del consentimiento que ocupa varias líneas.", 200))},
            New camposFormulario With {.pregunta = "¿Tiene alergias?", .esRespuestaBool = True},
            New camposFormulario With {.pregunta = "Fecha de la última visita", .esRespuestaFecha = True},
            New camposFormulario With {.pregunta = "Síntomas", .esRespuestaMultipleNoExclusiva = True, .respuestaMultipleStr = "Fiebre$Tos$Dolor"},
            New camposFormulario With {.pregunta = "Observaciones", .esRespuestaTexto = True}}
        Dim patient As New formulariosPacienteObj With {.formulario = New formulario With {.campos = campos}}
        patient.respuestas.Add(New respuestas With {.idPregunta = campos(2).idPregunta, .respuestaBool = "True"})
        patient.respuestas.Add(New respuestas With {.idPregunta = campos(3).idPregunta, .fechaDDMMAA = "05/03/2021"})
        patient.respuestas.Add(New respuestas With {.idPregunta = campos(4).idPregunta, .multiple = New List(Of String) From {"Tos"}})
        Dim path = New formulariosPacienteBrain().createFormPDF(patient)
        Assert.StartsWith(settingsCS.localSettings.tempPathDirectory, path)
        Dim text = pdfText(path)
        Using document = UglyToad.PdfPig.PdfDocument.Open(path)
            Assert.True(document.NumberOfPages >= 3)
            Assert.Contains("Consentimiento informado", text)
            Assert.Contains("¿Tiene alergias?", text)
            Assert.Contains("Sí", text)
            Assert.Contains(New Date(2021, 3, 5).ToShortDateString, text)
            Assert.Contains("Tos: Sí", text)
            Assert.Contains("Fiebre: No", text)
            Assert.Contains("Observaciones", text)
            ' Each page is drawn onto a page without margins, under the footer's line.
            Assert.True(document.GetPage(1).GetWords().First.BoundingBox.Top < 842 - 80)
        End Using
    End Sub

End Class
