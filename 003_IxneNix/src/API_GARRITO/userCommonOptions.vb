' Serializable per-user interface options: a webVersion string, Boolean flags for hiding sections
' and ten numbered custom libraries, and lists that restrict library item fields and actions.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class userCommonOptions
        Public Property webVersion As String
        Public Property fondoHidden As Boolean
        Public Property etboxHidden As Boolean
        Public Property alldocumentsHidden As Boolean
        Public Property mydocumentsHidden As Boolean
        Public Property alertsHidden As Boolean
        Public Property publiclinksHidden As Boolean
        Public Property trashHidden As Boolean
        Public Property collectionsHidden As Boolean
        Public Property usersHidden As Boolean
        Public Property mailboxesHidden As Boolean
        ''' <summary>
        ''' The ten custom libraries are fixed numbered properties rather than a collection, so an
        ''' eleventh library would need a new property here.
        ''' </summary>
        Public Property customLibrary1Hidden As Boolean
        Public Property customLibrary2Hidden As Boolean
        Public Property customLibrary3Hidden As Boolean
        Public Property customLibrary4Hidden As Boolean
        Public Property customLibrary5Hidden As Boolean
        Public Property customLibrary6Hidden As Boolean
        Public Property customLibrary7Hidden As Boolean
        Public Property customLibrary8Hidden As Boolean
        Public Property customLibrary9Hidden As Boolean
        Public Property customLibrary10Hidden As Boolean
        ''' <summary>
        ''' Denied fields sit in two separate lists, one for viewing and one for searching, so
        ''' restricting a field in both places needs an entry in each.
        ''' </summary>
        Public Property customLibraryItemDeniedFieldsForView As List(Of libraryItemDeniedField)
        Public Property customLibraryItemDeniedFieldsForSearch As List(Of libraryItemDeniedField)
        ''' <summary>
        ''' The libraryItemId in each entry ties its action flags to one library item.
        ''' </summary>
        Public Property customLibraryDeniedActions As List(Of libraryItemDeniedActions)
    End Class
End Namespace
