Imports iTextSharp.text.pdf
Imports UglyToad.PdfPig.Content

' Stand-in for the iText 5 text extraction classes (iTextSharp.text.pdf.parser) that the
' iTextSharp.LGPLv2.Core port lacks. The letters and their positions are read with PdfPig.
Namespace iTextSharp.text.pdf.parser

    ''' <summary>Decides whether a piece of text takes part in the extraction.</summary>
    Public MustInherit Class RenderFilter
        Public MustOverride Function AllowText(ByVal letter As Letter) As Boolean
    End Class

    ''' <summary>Lets through the text whose glyph box meets the region.</summary>
    Public Class RegionTextRenderFilter
        Inherits RenderFilter

        Private ReadOnly region As System.util.RectangleJ

        Public Sub New(ByVal region As System.util.RectangleJ)
            Me.region = region
        End Sub

        Public Overrides Function AllowText(ByVal letter As Letter) As Boolean
            Dim box = letter.GlyphRectangle
            Return box.Left <= region.X + region.Width AndAlso box.Right >= region.X AndAlso
                   box.Bottom <= region.Y + region.Height AndAlso box.Top >= region.Y
        End Function
    End Class

    ''' <summary>Puts the letters it is given in reading order: lines from the top, letters from the left.</summary>
    Public Class LocationTextExtractionStrategy
        Public Function GetResultantText(ByVal letters As IEnumerable(Of Letter)) As String
            Dim lines = letters.GroupBy(Function(l) Math.Round(l.StartBaseLine.Y)).OrderByDescending(Function(g) g.Key)
            Return String.Join(vbLf, lines.Select(Function(g) String.Concat(g.OrderBy(Function(l) l.StartBaseLine.X).Select(Function(l) l.Value))))
        End Function
    End Class

    ''' <summary>Hands the strategy only the text that every filter allows.</summary>
    Public Class FilteredTextRenderListener
        Public ReadOnly Property strategy As LocationTextExtractionStrategy
        Public ReadOnly Property filters As RenderFilter()

        Public Sub New(ByVal strategy As LocationTextExtractionStrategy, ByVal ParamArray filters As RenderFilter())
            Me.strategy = strategy
            Me.filters = filters
        End Sub
    End Class

    Public Class PdfTextExtractor
        ''' <summary>The text of one page (1 is the first) that the listener's filters allow.</summary>
        Public Shared Function GetTextFromPage(ByVal reader As PdfReader, ByVal pageNumber As Integer, ByVal listener As FilteredTextRenderListener) As String
            Dim file As RandomAccessFileOrArray = reader.SafeFile
            file.ReOpen()
            Dim bytes(file.Length - 1) As Byte
            file.Seek(0)
            file.ReadFully(bytes)
            file.Close()
            Using document = UglyToad.PdfPig.PdfDocument.Open(bytes)
                Dim letters = document.GetPage(pageNumber).Letters.Where(Function(l) listener.filters.All(Function(f) f.AllowText(l)))
                Return listener.strategy.GetResultantText(letters)
            End Using
        End Function
    End Class

End Namespace
