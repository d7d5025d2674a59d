' Serializable set of Boolean flags, keyed by library item id, covering file download, row edit,
' row removal, row add and file add.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class libraryItemDeniedActions
        Public Property libraryItemId As Integer
        Public Property downloadFile As Boolean
        Public Property editRow As Boolean
        Public Property removeRow As Boolean
        Public Property addRow As Boolean
        Public Property addFile As Boolean
    End Class

End Namespace
