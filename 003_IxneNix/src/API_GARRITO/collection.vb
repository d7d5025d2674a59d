' Serializable collection record and a list response wrapping such records; the fields match
' abstractCollection one for one, though the two types share no inheritance.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class collection


        Public Property collectionId As Integer

        Public Property fromUserId As Integer

        Public Property fromCompanyId As Integer

        Public Property name As String

        Public Property parentId As Integer


    End Class

    <System.Serializable()> _
    Public Class collectionListResponse

        Public Property value As List(Of collection)

        Public Property errorMessage As String

        Public Property success As Boolean

    End Class
End Namespace
