' Plain serializable data holders: a collection record with owner, name and parent ids, and a
' response that wraps a list of such records.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class abstractCollection


        Public Property collectionId As Integer

        Public Property fromUserId As Integer

        Public Property fromCompanyId As Integer

        Public Property name As String

        ''' <summary>
        ''' Integer, so it reads 0 when never set.
        ''' </summary>
        Public Property parentId As Integer


    End Class

    <System.Serializable()> _
    Public Class abstractCollectionListResponse

        Public Property value As List(Of abstractCollection)

        Public Property errorMessage As String

        Public Property success As Boolean

    End Class

End Namespace
