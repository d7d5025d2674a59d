' Stand-in for iText 5's System.util.RectangleJ, which the iTextSharp.LGPLv2.Core port lacks: a
' rectangle in PDF points from its lower left corner.
Namespace System.util
    Public Class RectangleJ
        Public ReadOnly Property X As Single
        Public ReadOnly Property Y As Single
        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            Me.X = x
            Me.Y = y
            Me.Width = width
            Me.Height = height
        End Sub
    End Class
End Namespace
