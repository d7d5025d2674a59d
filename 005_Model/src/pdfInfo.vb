''' <summary>
''' Plain holder for a PDF's page count and page dimensions.
''' </summary>
Public Class pdfInfo

    Public Property numberOfPages As Integer
    Public Property width As Integer
    Public Property height As Integer


End Class
