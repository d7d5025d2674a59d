' Serializable pair of a base64 thumbnail string and a fileSha string.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class thumbnail

        Public Property base64thumbnail As String

        Public Property fileSha As String

    End Class
End Namespace
