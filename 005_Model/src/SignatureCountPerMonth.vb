' Keeps a count of signatures per company and month in a database table, using the DAL persistence
' layer. SignatureCountPerMonth describes the table's columns and row type,
' SignatureCountPerMonthObj represents one row, and SignatureCountPerMonthBrain runs every query
' and write through one SignatureCountPerMonth instance. Each write calls add, update or remove
' and then synchronize. Most writers turn a failed DALOperationResult into an Exception that
' carries its message. Months are stored as yyyymm integers, such as 202403.
Imports DAL
Imports System.Runtime.Serialization

Public Class SignatureCountPerMonth
    Inherits persistentList

    ''' <summary>
    ''' The column names here are the same strings as the SignatureCountPerMonthObj properties and
    ''' its propertyNames enum. Updates build column names from that enum, so renaming only one side
    ''' breaks them. Only idSignatureCountPerMonth is flagged True, and it is also the key column
    ''' that the row type sets.
    ''' </summary>
    Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of sqlColumnProperties)
        Dim columns As New List(Of sqlColumnProperties)
        columns.Add(New sqlColumnProperties("idSignatureCountPerMonth", dbTypes.int, True))
        columns.Add(New sqlColumnProperties("yyyymm", dbTypes.int, False))
        columns.Add(New sqlColumnProperties("idDistributor", dbTypes.int, False))
        columns.Add(New sqlColumnProperties("idCompany", dbTypes.int, False))
        columns.Add(New sqlColumnProperties("totalCount", dbTypes.int, False))
        Return columns
    End Function

    ''' <summary>
    ''' Callers in the Brain cast every listed item to SignatureCountPerMonthObj, so this must stay
    ''' the row type.
    ''' </summary>
    Public Overrides Function getObjectType() As System.Type
        Return GetType(SignatureCountPerMonthObj)
    End Function
    ''' <summary>
    ''' This constructor sets the inherited databaseName. The parameterless constructor below leaves
    ''' it at the base class's value.
    ''' </summary>
    Public Sub New(pDatabaseName As String)
        databaseName = pDatabaseName
    End Sub
    Public Sub New()

    End Sub
End Class

<DataContract>
<Serializable>
Public Class SignatureCountPerMonthObj
    Inherits DAL.persistentObject
    ''' <summary>
    ''' The enum names must equal the column names, because the Brain passes
    ''' propertyNames.totalCount.ToString as the column to update.
    ''' </summary>
    Enum propertyNames
        idSignatureCountPerMonth
        yyyymm
        idDistributor
        idCompany
        totalCount
    End Enum


    Private _idSignatureCountPerMonth As Integer
    <DataMember>
    Public Property idSignatureCountPerMonth() As Integer
        Get
            Return _idSignatureCountPerMonth
        End Get
        Set(ByVal value As Integer)
            _idSignatureCountPerMonth = value
        End Set

    End Property
    ''' <summary>
    ''' yyyymm holds the year times 100 plus the month, for example 202403. The yearly queries
    ''' depend on this form for their range filter and for reading the month from the last two
    ''' digits.
    ''' </summary>
    Private _yyyymm As Integer
    <DataMember>
    Public Property yyyymm() As Integer
        Get
            Return _yyyymm
        End Get
        Set(ByVal value As Integer)
            _yyyymm = value
        End Set

    End Property

    Private _idDistributor As Integer
    <DataMember>
    Public Property idDistributor() As Integer
        Get
            Return _idDistributor
        End Get
        Set(ByVal value As Integer)
            _idDistributor = value
        End Set

    End Property

    Private _idCompany As Integer
    <DataMember>
    Public Property idCompany() As Integer
        Get
            Return _idCompany
        End Get
        Set(ByVal value As Integer)
            _idCompany = value
        End Set

    End Property

    Private _totalCount As Integer
    <DataMember>
    Public Property totalCount() As Integer
        Get
            Return _totalCount
        End Get
        Set(ByVal value As Integer)
            _totalCount = value
        End Set

    End Property

    Public Sub New()
        ' Marks idSignatureCountPerMonth as the key column for every new row object.
        MyBase.setKeyColumn("idSignatureCountPerMonth")
    End Sub

    Public Overrides Function ToString() As String


        ' Joins all five values with " --- ", for example "5 --- 202403 --- 2 --- 7 --- 12".
        Return idSignatureCountPerMonth.ToString & " --- " & yyyymm.ToString & " --- " & idDistributor.ToString & " --- " & idCompany.ToString & " --- " & totalCount.ToString

    End Function

End Class
''' <summary>
''' SignatureCountPerMonthBrain holds one SignatureCountPerMonth and exposes counter operations on
''' it. Replacing oSignatureCountPerMonth redirects all later calls to that list and its database.
''' </summary>
Public Class SignatureCountPerMonthBrain
    Private _oSignatureCountPerMonth As SignatureCountPerMonth
    Public Property oSignatureCountPerMonth As SignatureCountPerMonth
        Get
            Return Me._oSignatureCountPerMonth
        End Get
        Set(ByVal value As SignatureCountPerMonth)
            _oSignatureCountPerMonth = value
        End Set
    End Property
    Public Sub New()
        Me.oSignatureCountPerMonth = New SignatureCountPerMonth()
    End Sub
    Public Sub New(ByVal databaseName As String)
        Me.oSignatureCountPerMonth = New SignatureCountPerMonth(databaseName)
    End Sub
    ''' <summary>
    ''' Adds one to the counter for a company and month, creating the row on first use. For example,
    ''' the first call for 202403 and company 7 inserts a row with totalCount 1. The next call reads
    ''' that row and writes 2.
    ''' </summary>
    Public Sub increaseCounter(ByVal yyyymm As Int32, ByVal idDistributor As Int32, ByVal idCompany As Int32)
        Dim operationResult As DAL.DALOperationResult = Nothing
        ' The filter uses only company and month. idDistributor is not matched, so an existing row
        ' keeps the distributor it was created with.
        Dim list As List(Of Object) = oSignatureCountPerMonth.list(New DAL.selectCondition("idCompany", DAL.selectCondition.operatorEnum.equals, idCompany), New DAL.selectCondition("yyyymm", DAL.selectCondition.operatorEnum.equals, yyyymm))
        Dim objList As List(Of SignatureCountPerMonthObj) = list.ConvertAll(Function(x) CType(x, SignatureCountPerMonthObj))
        If objList.Count = 0 Then
            oSignatureCountPerMonth.add(New SignatureCountPerMonthObj() With {.yyyymm = yyyymm, .idDistributor = idDistributor, .idCompany = idCompany, .totalCount = 1})
            operationResult = oSignatureCountPerMonth.synchronize(True)
        Else
            ' If several rows match, only the first one returned is incremented.
            Dim obj As SignatureCountPerMonthObj = objList.Item(0)
            obj.totalCount += 1
            updateSignatureCountPerMonthObjOnlyCounter(obj.idSignatureCountPerMonth, obj)
            ' The update method throws on its own failure, so reaching this line means success,
            ' and a successful result is built by hand.
            operationResult = New DAL.DALOperationResult(True, "")
        End If
        If operationResult.success = False Then Throw New Exception(operationResult.errorMessage)
    End Sub
    ''' <summary>
    ''' Writes only the totalCount column of the row with the given id. Other changed properties of
    ''' the object are not saved.
    ''' </summary>
    Public Sub updateSignatureCountPerMonthObjOnlyCounter(ByVal idSignatureCountPerMonth As Int32, ByVal newSignatureCountPerMonthObj As SignatureCountPerMonthObj)
        ' The id argument and the object's id must agree, so the object cannot point the update at
        ' a different row.
        If idSignatureCountPerMonth <> newSignatureCountPerMonthObj.idSignatureCountPerMonth Then
            Throw New Exception("No se puede modificar el parámetro identificador.")
        End If
        oSignatureCountPerMonth.update(New String() {SignatureCountPerMonthObj.propertyNames.totalCount.ToString}, New Object() {newSignatureCountPerMonthObj.totalCount}, New selectCondition("idSignatureCountPerMonth", selectCondition.operatorEnum.equals, idSignatureCountPerMonth))
        Dim operationResult As DALOperationResult = oSignatureCountPerMonth.synchronize()
        If operationResult.success = False Then Throw New Exception(operationResult.errorMessage)
    End Sub
    ''' <summary>
    ''' Returns the first matching row's count, or 0 when the company has no row for that month.
    ''' </summary>
    Public Function getMonthCounterByCompany(ByVal yyyymm As Int32, ByVal idCompany As Int32) As Int32
        Dim list As List(Of Object) = oSignatureCountPerMonth.list(New DAL.selectCondition("idCompany", DAL.selectCondition.operatorEnum.equals, idCompany), New DAL.selectCondition("yyyymm", DAL.selectCondition.operatorEnum.equals, yyyymm))
        Dim objList As List(Of SignatureCountPerMonthObj) = list.ConvertAll(Function(x) CType(x, SignatureCountPerMonthObj))
        If objList.Count > 0 Then
            Return objList(0).totalCount
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Adds up totalCount over every month recorded for the company. With no rows, the result is 0.
    ''' </summary>
    Public Function getTotalCounterByCompany(ByVal idCompany As Int32) As Int32
        Dim list As List(Of Object) = oSignatureCountPerMonth.list(New DAL.selectCondition("idCompany", DAL.selectCondition.operatorEnum.equals, idCompany))
        Dim objList As List(Of SignatureCountPerMonthObj) = list.ConvertAll(Function(x) CType(x, SignatureCountPerMonthObj))
        Dim total As Int32 = 0
        For Each obj As SignatureCountPerMonthObj In objList
            total += obj.totalCount
        Next
        Return total
    End Function
    Public Function getTotalCounterByDistributor(ByVal idDistributor As Int32) As Int32
        Dim list As List(Of Object) = oSignatureCountPerMonth.list(New DAL.selectCondition("idDistributor", DAL.selectCondition.operatorEnum.equals, idDistributor))
        Dim objList As List(Of SignatureCountPerMonthObj) = list.ConvertAll(Function(x) CType(x, SignatureCountPerMonthObj))
        Dim total As Int32 = 0
        For Each obj As SignatureCountPerMonthObj In objList
            total += obj.totalCount
        Next
        Return total
    End Function
    Public Function getYearlyCountersByCompany(ByVal yyyy As Int32, ByVal idCompany As Int32) As List(Of Int32)
        ' The year is filtered as the range of months yyyy01 to yyyy12.
        Dim list As List(Of Object) = oSignatureCountPerMonth.list(New DAL.selectCondition("idCompany", DAL.selectCondition.operatorEnum.equals, idCompany), New DAL.selectCondition("yyyymm", selectCondition.operatorEnum.greaterThan, yyyy * 100), New DAL.selectCondition("yyyymm", selectCondition.operatorEnum.smallerThan, yyyy * 100 + 13))
        Dim objList As List(Of SignatureCountPerMonthObj) = list.ConvertAll(Function(x) CType(x, SignatureCountPerMonthObj))
        Dim l As New List(Of Int32)
        Dim dic As New Dictionary(Of String, Int32)
        Dim month As String
        For Each obj As SignatureCountPerMonthObj In objList
            ' Substring(4) takes the text after the four-digit year, so 202403 gives the key "03".
            month = obj.yyyymm.ToString.Substring(4)
            If dic.ContainsKey(month) Then
                dic(month) = dic(month) + obj.totalCount
            Else
                dic.Add(month, obj.totalCount)
            End If
        Next
        ' The keys are formatted with "00" to match those substrings. The result always has twelve
        ' entries, January first, with 0 for months that have no rows.
        For Each monthkey As String In {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}.Select(Function(x) x.ToString("00"))
            If dic.ContainsKey(monthkey) Then
                l.Add(dic(monthkey))
            Else
                l.Add(0)
            End If
        Next
        Return l
    End Function
    ''' <summary>
    ''' Same as the company version but filtered by distributor. Rows from several companies in one
    ''' month add together: counts of 5 and 3 in 202403 put 8 at index 2.
    ''' </summary>
    Public Function getYearlyCountersByDistributor(ByVal yyyy As Int32, ByVal idDistributor As Int32) As List(Of Int32)
        Dim list As List(Of Object) = oSignatureCountPerMonth.list(New DAL.selectCondition("idDistributor", DAL.selectCondition.operatorEnum.equals, idDistributor), New DAL.selectCondition("yyyymm", selectCondition.operatorEnum.greaterThan, yyyy * 100), New DAL.selectCondition("yyyymm", selectCondition.operatorEnum.smallerThan, yyyy * 100 + 13))
        Dim objList As List(Of SignatureCountPerMonthObj) = list.ConvertAll(Function(x) CType(x, SignatureCountPerMonthObj))
        Dim l As New List(Of Int32)
        Dim dic As New Dictionary(Of String, Int32)
        Dim month As String
        For Each obj As SignatureCountPerMonthObj In objList
            month = obj.yyyymm.ToString.Substring(4)
            If dic.ContainsKey(month) Then
                dic(month) = dic(month) + obj.totalCount
            Else
                dic.Add(month, obj.totalCount)
            End If
        Next
        For Each monthkey As String In {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}.Select(Function(x) x.ToString("00"))
            If dic.ContainsKey(monthkey) Then
                l.Add(dic(monthkey))
            Else
                l.Add(0)
            End If
        Next
        Return l
    End Function
    ''' <summary>
    ''' With no arguments, this returns up to 999999999 rows in ascending id order, starting at
    ''' offset 0.
    ''' </summary>
    Public Function searchSignatureCountPerMonthObj(Optional ByVal order As DAL.sortResultsCondition.orderWay = sortResultsCondition.orderWay.asc, Optional ByVal offset As Integer = 0, Optional ByVal numresults As Integer = 999999999, Optional ByVal conditions As selectCondition() = Nothing, Optional ByVal orderByField As String = "idSignatureCountPerMonth") As List(Of SignatureCountPerMonthObj)
        ' A Nothing conditions argument becomes an empty array, so the list is sorted and paged
        ' without any filter.
        Dim list As List(Of Object) = oSignatureCountPerMonth.list(New sortResultsCondition(numresults, orderByField, order, offset), If(conditions, New selectCondition() {}))
        Return list.ConvertAll(Function(x) CType(x, SignatureCountPerMonthObj))
    End Function
    ''' <summary>
    ''' Deletes the row with the given id and then calls synchronize, like the other writers.
    ''' </summary>
    Public Sub removeSignatureCountPerMonthObj(ByVal idSignatureCountPerMonth As Int32)
        oSignatureCountPerMonth.remove(New selectCondition("idSignatureCountPerMonth", selectCondition.operatorEnum.equals, idSignatureCountPerMonth))
        oSignatureCountPerMonth.synchronize()
    End Sub
End Class
