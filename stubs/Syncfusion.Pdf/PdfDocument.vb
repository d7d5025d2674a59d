Imports System.IO
Imports Syncfusion.Pdf.Graphics

' Stand-in for the Syncfusion.Pdf document model (no Syncfusion package is to be had): pages keep
' what is drawn on them, with the origin at the top left of the area inside the margins, and Save
' writes the document with iTextSharp.
Namespace Syncfusion.Pdf

    Public Class PdfMargins
        Public Property Left As Single
        Public Property Top As Single
        Public Property Right As Single
        Public Property Bottom As Single

        Public WriteOnly Property All As Single
            Set(value As Single)
                Left = value : Top = value : Right = value : Bottom = value
            End Set
        End Property
    End Class

    Public Class PdfPageSettings
        Public Property Margins As New PdfMargins With {.All = 40}
        Public ReadOnly Property Size As SizeF = New SizeF(iTextSharp.text.PageSize.A4.Width, iTextSharp.text.PageSize.A4.Height)
    End Class

    Public Class PdfPage
        Friend ReadOnly document As PdfDocument
        Public ReadOnly Property Graphics As New PdfGraphics

        Friend Sub New(ByVal document As PdfDocument)
            Me.document = document
        End Sub

        Public Function GetClientSize() As SizeF
            Dim settings = document.PageSettings
            Return New SizeF(settings.Size.Width - settings.Margins.Left - settings.Margins.Right, settings.Size.Height - settings.Margins.Top - settings.Margins.Bottom)
        End Function
    End Class

    Public Class PdfPageCollection
        Private ReadOnly document As PdfDocument
        Private ReadOnly pages As New List(Of PdfPage)

        Friend Sub New(ByVal document As PdfDocument)
            Me.document = document
        End Sub

        Public Function Add() As PdfPage
            Dim page As New PdfPage(document)
            pages.Add(page)
            Return page
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As PdfPage
            Get
                Return pages(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return pages.Count
            End Get
        End Property
    End Class

    ''' <summary>What is drawn in a band of every page; Bottom sits at the foot of the page.</summary>
    Public Class PdfPageTemplateElement
        Public ReadOnly Property X As Single
        Public ReadOnly Property Y As Single
        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single
        Public ReadOnly Property Graphics As New PdfGraphics

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            Me.X = x : Me.Y = y : Me.Width = width : Me.Height = height
        End Sub
    End Class

    Public Class PdfDocumentTemplate
        Public Property Bottom As PdfPageTemplateElement
    End Class

    Public Class PdfDocument
        Implements IDisposable

        Public ReadOnly Property PageSettings As New PdfPageSettings
        Public ReadOnly Property Pages As PdfPageCollection
        Public ReadOnly Property Template As New PdfDocumentTemplate

        Public Sub New()
            Pages = New PdfPageCollection(Me)
        End Sub

        Public Sub Save(ByVal path As String)
            Using file As New FileStream(path, FileMode.Create)
                Save(file)
            End Using
        End Sub

        ''' <summary>The stream is left open, as it is when the caller reads it back.</summary>
        Public Sub Save(ByVal stream As Stream)
            Dim size = PageSettings.Size
            Dim document As New iTextSharp.text.Document(New iTextSharp.text.Rectangle(size.Width, size.Height), 0, 0, 0, 0)
            Dim writer = iTextSharp.text.pdf.PdfWriter.GetInstance(document, stream)
            writer.CloseStream = False
            document.Open()
            For i As Integer = 0 To Pages.Count - 1
                If i > 0 Then document.NewPage()
                writer.PageEmpty = False
                Pages(i).Graphics.render(writer, PageSettings.Margins.Left, size.Height - PageSettings.Margins.Top)
                If Template.Bottom IsNot Nothing Then Template.Bottom.Graphics.render(writer, Template.Bottom.X, Template.Bottom.Height)
            Next
            document.Close()
        End Sub

        Public Sub Close(ByVal completely As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Syncfusion.Pdf.Parsing

    ''' <summary>A PDF read back, whose pages can be drawn into another document.</summary>
    Public Class PdfLoadedDocument
        Public ReadOnly Property Pages As New List(Of PdfLoadedPage)

        Public Sub New(ByVal stream As Stream)
            Dim bytes As Byte()
            Using copy As New MemoryStream()
                If stream.CanSeek Then stream.Position = 0
                stream.CopyTo(copy)
                bytes = copy.ToArray()
            End Using
            Dim reader As New iTextSharp.text.pdf.PdfReader(bytes)
            For page As Integer = 1 To reader.NumberOfPages
                Pages.Add(New PdfLoadedPage(New PdfTemplate(bytes, page, reader.GetPageSize(page).Height)))
            Next
            reader.Close()
        End Sub
    End Class

    Public Class PdfLoadedPage
        Private ReadOnly template As PdfTemplate

        Friend Sub New(ByVal template As PdfTemplate)
            Me.template = template
        End Sub

        Public Function CreateTemplate() As PdfTemplate
            Return template
        End Function
    End Class

End Namespace
