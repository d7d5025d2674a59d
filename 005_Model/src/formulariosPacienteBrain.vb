' Renders a patient's form and its answers as a PDF in the temp directory and returns the file
' path. Fields are drawn in order by writeLineInPdf, which places each block of text below the
' previous one and returns the new vertical position, threaded through every call. The content is
' first built in memory, then each page is stamped onto a second document that adds a footer and
' is saved to disk. Answers are matched to questions by idPregunta.
Imports System.Drawing
Imports System.IO
Imports Syncfusion.Pdf
Imports Syncfusion.Pdf.Parsing
Imports Syncfusion.Pdf.Graphics
Public Class formulariosPacienteBrain

    ''' <summary>
    ''' isForPreview only changes how unanswered single-choice questions are drawn. The returned
    ''' file is left for the caller; nothing here deletes it.
    ''' </summary>
    Public Function createFormPDF(f As formulariosPacienteObj, Optional isForPreview As Boolean = False) As String

        Dim fontSizeHeader As Integer = 20
        Dim fontSizeParagraph As Integer = 12
        ' Vertical position in the client area of the current last page; each call starts there
        ' and returns the bottom of what it drew.
        Dim cursorPosPdf As Integer = 0
        Dim formulario = f.formulario
        Dim fontNormalHeader As PdfFont = New PdfStandardFont(PdfFontFamily.Helvetica, fontSizeHeader)
        Dim fontNormalParagraph As PdfFont = New PdfStandardFont(PdfFontFamily.Helvetica, fontSizeParagraph)
        Dim fontBoldParagraph As PdfFont = New PdfStandardFont(PdfFontFamily.Helvetica, fontSizeParagraph, PdfFontStyle.Bold)
        ' Size 8, used only for the footer.
        Dim fontNormalQuestionNumber As PdfFont = New PdfStandardFont(PdfFontFamily.Helvetica, fontSizeParagraph - 4, PdfFontStyle.Regular)
        Dim memStr As New MemoryStream()

        ' A GUID file name keeps separate calls from writing to the same file.
        Dim pathT = settingsCS.localSettings.tempPathDirectory & Guid.NewGuid().ToString & ".pdf"

        If System.IO.File.Exists(pathT) = True Then System.IO.File.Delete(pathT)

        Using doc As PdfDocument = New PdfDocument()

            ' Text is laid out inside these margins; the second pass copies pages at full size, so
            ' the content keeps its position.
            doc.PageSettings.Margins = New PdfMargins() With {.Top = 90.0F, .Left = 50, .Right = 50, .Bottom = 90.0F}

            doc.Pages.Add()
            Dim layoutFormat As New PdfLayoutFormat
            ' Paginate lets text that overflows a page continue on new pages instead of being
            ' clipped.
            layoutFormat.Layout = PdfLayoutType.Paginate
            layoutFormat.Break = PdfLayoutBreakType.FitPage


            For Each camposFormulario As camposFormulario In f.formulario.campos
                ' A failure in one field, such as a malformed date or an empty answer list, drops
                ' the rest of that field and rendering goes on with the next one.
                Try

                    ' Only one of titulo, parrafo or pregunta is drawn per field, in that order of
                    ' priority.
                    If camposFormulario.titulo <> "" Then
                        cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalHeader, doc, camposFormulario.titulo & vbCrLf, cursorPosPdf)
                    ElseIf camposFormulario.parrafo <> "" Then
                        cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, camposFormulario.parrafo & vbCrLf & vbCrLf, cursorPosPdf)
                    ElseIf camposFormulario.pregunta <> "" Then
                        cursorPosPdf = writeLineInPdf(layoutFormat, fontBoldParagraph, doc, camposFormulario.pregunta, cursorPosPdf)

                        ' idPregunta is a hash of the field's current content, so answers saved
                        ' before the field was edited find no match and the question is drawn
                        ' unanswered.
                        Dim respuestaMatch = f.respuestas.Find(Function(x) x.idPregunta = camposFormulario.idPregunta)

                        ' No answer: draw empty boxes or blank space to be filled in by hand.
                        If respuestaMatch Is Nothing Then
                            If camposFormulario.esRespuestaBool Then
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & "[   ]  SÍ" & vbCrLf & vbTab & "[   ]  NO" & vbCrLf & vbCrLf, cursorPosPdf)
                            ElseIf camposFormulario.esRespuestaMultiple Or camposFormulario.esRespuestaMultipleNoExclusiva Then

                                For Each multipleChoice In camposFormulario.respuestaMultiple
                                    If multipleChoice <> "" Then

                                        If camposFormulario.esRespuestaMultiple Then
                                            ' In preview, an unanswered single-choice question
                                            ' shows one blank line instead of its options; Exit
                                            ' For stops at the first non-empty choice.
                                            If isForPreview Then
                                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbCrLf, cursorPosPdf)
                                                Exit For
                                            Else
                                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & "[   ]  " & multipleChoice & vbCrLf, cursorPosPdf)
                                            End If

                                        End If

                                        If camposFormulario.esRespuestaMultipleNoExclusiva Then
                                            cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & "[   ]  " & multipleChoice & vbCrLf, cursorPosPdf)
                                        End If

                                    End If
                                Next
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbCrLf, cursorPosPdf)

                            Else

                                ' Text, date and number questions get two blank lines as writing
                                ' space.
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbCrLf & vbCrLf, cursorPosPdf)

                            End If
                        Else

                            If camposFormulario.esRespuestaBool Then
                                ' respuestaBool is a string converted with CBool, e.g. "True"
                                ' prints Sí.
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & If(CBool(respuestaMatch.respuestaBool), "Sí", "No"), cursorPosPdf)
                            End If

                            If camposFormulario.esRespuestaFecha Then
                                Dim dateComponent As String()
                                ' Parts are day, month, year: "05/03/2021" becomes 5 March 2021,
                                ' printed in the current culture's short date format.
                                dateComponent = respuestaMatch.fechaDDMMAA.Split("/"c)
                                Dim displayedDate As New Date(CInt(dateComponent(2)), CInt(dateComponent(1)), CInt(dateComponent(0)))
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & displayedDate.ToShortDateString, cursorPosPdf)
                            End If

                            If camposFormulario.esRespuestaInteger Then
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & respuestaMatch.numero.ToString, cursorPosPdf)
                            End If

                            If camposFormulario.esRespuestaMultiple Then
                                ' Single choice shows only the first stored item.
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & respuestaMatch.multiple.Item(0), cursorPosPdf)
                            End If

                            If camposFormulario.esRespuestaMultipleNoExclusiva Then
                                ' Checked choices are listed as Sí, then every other non-empty
                                ' option of the field as No.
                                For Each multipleCheckedChoice In respuestaMatch.multiple
                                    cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & multipleCheckedChoice & ": Sí" & vbCrLf, cursorPosPdf)
                                Next
                                For Each multipleChoice In camposFormulario.respuestaMultiple
                                    If multipleChoice <> "" And respuestaMatch.multiple.Contains(multipleChoice) = False Then
                                        cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & multipleChoice & ": No" & vbCrLf, cursorPosPdf)
                                    End If
                                Next
                            End If

                            If camposFormulario.esRespuestaTexto Then
                                cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbTab & respuestaMatch.texto, cursorPosPdf)
                            End If

                            cursorPosPdf = writeLineInPdf(layoutFormat, fontNormalParagraph, doc, vbCrLf, cursorPosPdf)

                        End If


                    End If
                Catch ex As Exception
                End Try


            Next

            ' Saving to memory lets the second document read back the laid-out pages.
            doc.Save(memStr)
            doc.Close(True)

        End Using

        Using doc2 As PdfDocument = New PdfDocument()
            Dim loadedDocument As PdfLoadedDocument = New PdfLoadedDocument(memStr)
            ' Zero margins and drawing at (0,0) copy each page unchanged, since its content
            ' already includes the first document's margins.
            doc2.PageSettings.Margins.All = 0
            For i = 0 To loadedDocument.Pages.Count - 1
                Dim Template As PdfTemplate = loadedDocument.Pages(i).CreateTemplate()
                doc2.Pages.Add()
                doc2.Pages(i).Graphics.DrawPdfTemplate(Template, New PointF(0, 0))
            Next

            ' Create footer template.
            Dim footerTemplate As PdfPageTemplateElement
            Dim footerText As String = ""
            ' Create font and brush.
            Dim font1 As PdfFont = fontNormalQuestionNumber
            Dim brush1 As PdfBrush = PdfBrushes.Black
            ' Footer band 50 points high, as wide as the full page; footerText is empty, so only
            ' the gray line appears.
            footerTemplate = New PdfPageTemplateElement(50, 0, doc2.Pages(0).GetClientSize().Width, 50)
            ' Set pen.
            Dim pen1 As PdfPen = PdfPens.Gray
            ' Draw the line.
            footerTemplate.Graphics.DrawLine(pen1, 20, 0, footerTemplate.Width - 20, 0)
            ' Draw the string.
            footerTemplate.Graphics.DrawString(footerText, font1, brush1, New System.Drawing.PointF(footerTemplate.Width / 2, 10), New PdfStringFormat() With {.Alignment = PdfTextAlignment.Center})

            ' Add footer template.
            doc2.Template.Bottom = footerTemplate
            ' With Template.Bottom set, the footer appears on every page of the saved file.
            doc2.Save(pathT)
        End Using

        Return pathT

    End Function

    ''' <summary>
    ''' Draws txt on the document's last page from cursorPosition down, over the full client width,
    ''' and returns the bottom of the drawn text rounded by CInt, e.g. 143.6 gives 144. When text
    ''' paginates onto a new page, that page becomes the last one for the next call. cursorPosition
    ''' is ByRef but not changed here.
    ''' </summary>
    Private Function writeLineInPdf(ByVal layoutFormat As PdfLayoutFormat, ByVal textFont As PdfFont, ByVal document As PdfDocument, ByVal txt As String, ByRef cursorPosition As Single) As Integer
        'Calculates the cursorPos position 

        Dim textElement As PdfTextElement = New PdfTextElement(txt, textFont)
        Dim lastPage As PdfPage = document.Pages(document.Pages.Count - 1)
        Dim format As PdfLayoutResult =
            textElement.Draw(
                lastPage,
                New RectangleF(0, cursorPosition, lastPage.GetClientSize().Width, lastPage.GetClientSize().Height),
                layoutFormat
            )

        Return CInt(format.Bounds.Bottom)

    End Function


End Class
