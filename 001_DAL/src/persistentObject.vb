''' <summary>
''' Base for an object stored through a persistentList, naming the column that is its key.
''' </summary>
<Serializable()>
Public MustInherit Class persistentObject

    Protected ReadOnly Property keyColumn As String

    Protected Sub setKeyColumn(ByVal columnName As String)
        _keyColumn = columnName
    End Sub

End Class
