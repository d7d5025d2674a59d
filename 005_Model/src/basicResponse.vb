' Copies of the document server's response classes of 003_IxneNix (API_GARRITO), which Model's API
' calls read under the Model namespace.

<Serializable()>
Public Class basicResponse
    Property errorMessage As String

    Property success As Boolean
End Class

<Serializable()>
Public Class versionsMetadataListResponse
    Property errorMessage As String

    Property success As Boolean
End Class
