Imports iTextSharp.text.pdf

' Stand-in for the Syncfusion.Pdf graphics and text layout (no Syncfusion package is to be had).
' Text is measured and broken into lines with the iTextSharp font metrics.
Namespace Syncfusion.Pdf.Graphics

    Public Enum PdfFontFamily
        Helvetica
    End Enum

    Public Enum PdfFontStyle
        Regular
        Bold
    End Enum

    Public MustInherit Class PdfFont
        Friend MustOverride ReadOnly Property baseFont As BaseFont
        Public MustOverride ReadOnly Property Size As Single

        Friend ReadOnly Property lineHeight As Single
            Get
                Return Size * 1.2F
            End Get
        End Property

        Friend Function measure(ByVal text As String) As Single
            Return baseFont.GetWidthPoint(text, Size)
        End Function
    End Class

    Public Class PdfStandardFont
        Inherits PdfFont

        Private ReadOnly font As BaseFont
        Private ReadOnly fontSize As Single

        Public Sub New(ByVal family As PdfFontFamily, ByVal size As Single, Optional ByVal style As PdfFontStyle = PdfFontStyle.Regular)
            font = BaseFont.CreateFont(If(style = PdfFontStyle.Bold, BaseFont.HELVETICA_BOLD, BaseFont.HELVETICA), BaseFont.CP1252, BaseFont.NOT_EMBEDDED)
            fontSize = size
        End Sub

        Friend Overrides ReadOnly Property baseFont As BaseFont
            Get
                Return font
            End Get
        End Property

        Public Overrides ReadOnly Property Size As Single
            Get
                Return fontSize
            End Get
        End Property
    End Class

    Public Class PdfBrush
        Friend ReadOnly color As iTextSharp.text.BaseColor

        Friend Sub New(ByVal color As iTextSharp.text.BaseColor)
            Me.color = color
        End Sub
    End Class

    Public Class PdfBrushes
        Public Shared ReadOnly Property Black As New PdfBrush(iTextSharp.text.BaseColor.Black)
    End Class

    Public Class PdfPen
        Friend ReadOnly color As iTextSharp.text.BaseColor

        Friend Sub New(ByVal color As iTextSharp.text.BaseColor)
            Me.color = color
        End Sub
    End Class

    Public Class PdfPens
        Public Shared ReadOnly Property Gray As New PdfPen(iTextSharp.text.BaseColor.Gray)
    End Class

    Public Enum PdfTextAlignment
        Left
        Center
        Right
    End Enum

    Public Class PdfStringFormat
        Public Property Alignment As PdfTextAlignment
    End Class

    ''' <summary>One page of a PDF that was read back, ready to be drawn elsewhere.</summary>
    Public Class PdfTemplate
        Friend ReadOnly pdfBytes As Byte()
        Friend ReadOnly pageNumber As Integer
        Friend ReadOnly height As Single

        Friend Sub New(ByVal pdfBytes As Byte(), ByVal pageNumber As Integer, ByVal height As Single)
            Me.pdfBytes = pdfBytes
            Me.pageNumber = pageNumber
            Me.height = height
        End Sub
    End Class

    ''' <summary>
    ''' Keeps what is drawn, in points from the top left of its area, until the document is saved.
    ''' </summary>
    Public Class PdfGraphics
        Private ReadOnly operations As New List(Of Action(Of PdfWriter, Single, Single))

        Public Sub DrawLine(ByVal pen As PdfPen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            operations.Add(Sub(writer, left, top)
                               Dim cb = writer.DirectContent
                               cb.SetColorStroke(pen.color)
                               cb.MoveTo(left + x1, top - y1)
                               cb.LineTo(left + x2, top - y2)
                               cb.Stroke()
                           End Sub)
        End Sub

        Public Sub DrawString(ByVal text As String, ByVal font As PdfFont, ByVal brush As PdfBrush, ByVal point As PointF, ByVal format As PdfStringFormat)
            Dim x As Single = point.X
            If format.Alignment = PdfTextAlignment.Center Then x -= font.measure(text) / 2
            If format.Alignment = PdfTextAlignment.Right Then x -= font.measure(text)
            drawText(text, font, brush, x, point.Y)
        End Sub

        Friend Sub drawText(ByVal text As String, ByVal font As PdfFont, ByVal brush As PdfBrush, ByVal x As Single, ByVal y As Single)
            operations.Add(Sub(writer, left, top)
                               Dim cb = writer.DirectContent
                               cb.BeginText()
                               cb.SetColorFill(brush.color)
                               cb.SetFontAndSize(font.baseFont, font.Size)
                               cb.SetTextMatrix(left + x, top - y - font.Size)
                               cb.ShowText(text)
                               cb.EndText()
                           End Sub)
        End Sub

        Public Sub DrawPdfTemplate(ByVal template As PdfTemplate, ByVal location As PointF)
            operations.Add(Sub(writer, left, top)
                               Dim page = writer.GetImportedPage(New PdfReader(template.pdfBytes), template.pageNumber)
                               writer.DirectContent.AddTemplate(page, left + location.X, top - location.Y - template.height)
                           End Sub)
        End Sub

        Friend Sub render(ByVal writer As PdfWriter, ByVal left As Single, ByVal top As Single)
            For Each operation In operations
                operation(writer, left, top)
            Next
        End Sub
    End Class

    Public Enum PdfLayoutType
        Paginate
        OnePage
    End Enum

    Public Enum PdfLayoutBreakType
        FitPage
        FitElement
    End Enum

    Public Class PdfLayoutFormat
        Public Property Layout As PdfLayoutType
        Public Property Break As PdfLayoutBreakType
    End Class

    Public Class PdfLayoutResult
        Public ReadOnly Property Page As PdfPage
        Public ReadOnly Property Bounds As RectangleF

        Friend Sub New(ByVal page As PdfPage, ByVal bounds As RectangleF)
            Me.Page = page
            Me.Bounds = bounds
        End Sub
    End Class

    ''' <summary>
    ''' Text broken into lines at its line breaks and where a word would pass the width; a tab is
    ''' an indent. With Paginate, lines that pass the foot of the page go on to a new page.
    ''' </summary>
    Public Class PdfTextElement
        Private Const tabWidth As Single = 36
        Private ReadOnly text As String
        Private ReadOnly font As PdfFont

        Public Sub New(ByVal text As String, ByVal font As PdfFont)
            Me.text = text
            Me.font = font
        End Sub

        Public Function Draw(ByVal page As PdfPage, ByVal bounds As RectangleF, ByVal format As PdfLayoutFormat) As PdfLayoutResult
            Dim y As Single = bounds.Y
            Dim top As Single = bounds.Y
            Dim pageBottom As Single = page.GetClientSize().Height
            For Each paragraph As String In text.Replace(vbCr, "").Split(CChar(vbLf))
                Dim indent As Single = (paragraph.Length - paragraph.TrimStart(CChar(vbTab)).Length) * tabWidth
                For Each line As String In wrap(paragraph.TrimStart(CChar(vbTab)), bounds.Width - indent)
                    If y + font.lineHeight > pageBottom AndAlso format.Layout = PdfLayoutType.Paginate Then
                        page = nextPage(page)
                        y = 0 : top = 0
                    End If
                    If line <> "" Then page.Graphics.drawText(line.Replace(vbTab, " "), font, PdfBrushes.Black, bounds.X + indent, y)
                    y += font.lineHeight
                Next
            Next
            Return New PdfLayoutResult(page, New RectangleF(bounds.X, top, bounds.Width, y - top))
        End Function

        Private Function nextPage(ByVal page As PdfPage) As PdfPage
            Dim pages = page.document.Pages
            For i As Integer = 0 To pages.Count - 2
                If pages(i) Is page Then Return pages(i + 1)
            Next
            Return pages.Add()
        End Function

        Private Function wrap(ByVal paragraph As String, ByVal width As Single) As List(Of String)
            Dim lines As New List(Of String)
            Dim line As String = ""
            For Each word As String In paragraph.Split(" "c)
                Dim candidate As String = If(line = "", word, line & " " & word)
                If line <> "" AndAlso font.measure(candidate) > width Then
                    lines.Add(line)
                    line = word
                Else
                    line = candidate
                End If
            Next
            lines.Add(line)
            Return lines
        End Function
    End Class

End Namespace
