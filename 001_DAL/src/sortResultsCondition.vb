''' <summary>
''' Produces the ORDER BY and paging fragment of a SELECT, in SQLite syntax or in the syntax shared
''' by SQL Server and Azure, from a field, direction, count, offset and optional custom ranking
''' given at construction. All settings are private and are set only by the constructor, so an
''' instance gives the same text for a given dialect each time. getDesiredResults gives the count
''' alone, padded with spaces, or an empty string when no limit applies.
''' </summary>
Public Class sortResultsCondition

    ''' <summary>
    ''' Only SQLite has its own branch in orderString; SQLServer and Azure fall to the same syntax.
    ''' </summary>
    Public Enum dbTypeEnum
        SQLServer = 0
        SQLite = 1
        Azure = 2
    End Enum

    Public Enum orderWay As Integer
        ''' <summary>
        ''' With unsetted, orderString returns an empty string even when a field is set, so no
        ''' paging is written either.
        ''' </summary>
        unsetted = 0
        asc = 1
        desc = 2
        custom = 3
    End Enum

    Private _fieldName As String = ""

    Private Property fieldName As String
        Get
            Return _fieldName
        End Get
        Set(value As String)
            _fieldName = value
        End Set
    End Property

    Private _sortOrder As orderWay = orderWay.unsetted


    Private Property sortOrder As orderWay
        Get
            Return _sortOrder
        End Get
        Set(value As orderWay)
            _sortOrder = value
        End Set
    End Property


    ''' <summary>
    ''' The default -1, like any value of zero or less, means no limit in both orderString and
    ''' getDesiredResults.
    ''' </summary>
    Private _resultsAmount As Integer = -1

    Private Property resultsAmount As Integer
        Get
            Return _resultsAmount
        End Get
        Set(value As Integer)
            _resultsAmount = value
        End Set
    End Property

    Private _offset As Integer = 0

    Private Property offset As Integer
        Get
            Return _offset
        End Get
        Set(value As Integer)
            _offset = value
        End Set
    End Property

    ''' <summary>
    ''' Read only for custom order on the non-SQLite path, where it is walked with For Each. There
    ''' it must be an enumerable, since For Each over Nothing throws.
    ''' </summary>
    Private _orderElements As Object

    Private Property orderElements As Object
        Get
            Return _orderElements
        End Get
        Set(value As Object)
            _orderElements = value
        End Set
    End Property

    Public ReadOnly Property orderString(ByVal dbtype As dbTypeEnum) As String
        Get
            ' Without a field name every dialect gets an empty string, so offset and count are
            ' also ignored.
            If Not fieldName.Equals("") Then
                Select Case dbtype
                    Case dbTypeEnum.SQLite
                        If sortOrder.Equals(orderWay.desc) Then
                            ' SQLite takes LIMIT offset,count. A count of zero or less means no
                            ' limit, which SQLite writes as -1.
                            Return " ORDER BY " + fieldName + " DESC " + "LIMIT " + offset.ToString + "," + If(resultsAmount > 0, resultsAmount, -1).ToString
                        ElseIf sortOrder.Equals(orderWay.asc) Then
                            ' Example: offset 20, count 10, field Name gives " ORDER BY Name ASC
                            ' LIMIT 20,10". With count 0 the ending becomes "LIMIT 20,-1".
                            Return " ORDER BY " + fieldName + " ASC " + "LIMIT " + offset.ToString + "," + If(resultsAmount > 0, resultsAmount, -1).ToString
                        ElseIf sortOrder.Equals(orderWay.custom) Then
                            'not supported for sqlite
                            Return ""
                        Else
                            ' Custom and unset orders give no clause on SQLite, so no LIMIT is
                            ' applied.
                            Return ""
                        End If
                    Case Else 'SQLSERVER, azure, etc.
                        If sortOrder.Equals(orderWay.desc) Then
                            ' Paging goes through OFFSET ... FETCH, which these servers accept
                            ' only after an ORDER BY, so it is emitted together with the sort. A
                            ' count of zero or less means no limit, so no FETCH is written.
                            Return " ORDER BY " + fieldName + " DESC " + "OFFSET " + offset.ToString + " ROWS " + If(resultsAmount > 0, "FETCH NEXT " + CStr(resultsAmount) + " ROWS ONLY ", "")
                        ElseIf sortOrder.Equals(orderWay.asc) Then
                            ' Example: offset 0, count 5 gives " ORDER BY f ASC OFFSET 0 ROWS
                            ' FETCH NEXT 5 ROWS ONLY ". With count 0 it ends after "ROWS ".
                            Return " ORDER BY " + fieldName + " ASC " + "OFFSET " + offset.ToString + " ROWS " + If(resultsAmount > 0, "FETCH NEXT " + CStr(resultsAmount) + " ROWS ONLY ", "")
                        ElseIf sortOrder.Equals(orderWay.custom) Then
                            ' Ranks rows by where their value appears in orderElements, starting
                            ' at 1, and sorts ascending by that rank. Offset and count are not
                            ' applied on this path.
                            Dim orderClause As String = " ORDER BY CASE " + fieldName + vbCrLf
                            Dim count As Integer = 1
                            For Each element As Object In orderElements
                                ' Quotes are doubled so each element stays inside its string
                                ' literal. Example: elements "b","a" give WHEN 'b' THEN 1 and WHEN
                                ' 'a' THEN 2.
                                orderClause += "WHEN '" + element.ToString.Replace("'", "''") + "' THEN " + count.ToString + vbCrLf
                                count += 1
                            Next
                            ' Values not in the list share the rank after the last element, 3 in
                            ' the example, so they come last.
                            orderClause += "ELSE " + count.ToString + " END"
                            Return orderClause
                        Else
                            Return ""
                        End If
                End Select

            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property getDesiredResults As String

        Get
            ' Example: a count of 10 gives " 10 "; zero or negative gives an empty string.
            If resultsAmount > 0 Then
                Return " " + CStr(resultsAmount) + " "
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' The only place these settings are assigned. poffset defaults to 0 and customOrderElements
    ''' matters only with orderWay.custom.
    ''' </summary>
    Public Sub New(ByVal desiredTopResults As Integer, ByVal fieldName As String, ByVal orderWayType As orderWay, Optional ByVal poffset As Integer = 0, Optional ByVal customOrderElements As Object = Nothing)
        resultsAmount = desiredTopResults
        Me.fieldName = fieldName
        sortOrder = orderWayType
        offset = poffset
        Me.orderElements = customOrderElements
    End Sub
End Class
