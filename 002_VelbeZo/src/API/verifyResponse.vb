' Declares four serializable response classes, each holding its result fields together with a
' success flag and an errorMessage string, which gives every response the same way to report
' failure.
Namespace API
<Serializable()>
Public Class pdfMetadataResponse

    Public Property numPages As Integer
    Public Property width As Integer
    Public Property height As Integer
    Public Property hasFixedCoordinates As Boolean
    Public Property fixedX As Integer
    Public Property fixedY As Integer
    Public Property fixedPage As Integer
    Public Property errorMessage As String
    Public Property success As Boolean

End Class

<Serializable()>
Public Class TabletsResponse
    Public Property tablets As List(Of Tablet)
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable()>
Public Class hashResponse
    Public Property hashObject As SignedDocumentHash
    ''' <summary>
    ''' The date is held as a plain String, not a Date, so any parsing is left to whoever reads it.
    ''' </summary>
    Public Property strDate As String
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable()>
Public Class chunkUploadResponse

    Public Property upload_id As String
    Public Property errorMessage As String
    Public Property success As Boolean

End Class
End Namespace
