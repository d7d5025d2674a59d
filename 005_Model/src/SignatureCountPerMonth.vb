Imports DAL
Imports System.Runtime.Serialization

''' <summary>
''' Table mapping for monthly signature totals per distributor and company. Column names match the
''' properties of SignatureCountPerMonthObj, which getObjectType returns.
''' </summary>
Public Class SignatureCountPerMonth
    Inherits persistentList

    Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of sqlColumnProperties)
        Dim databaseOSCO As New List(Of sqlColumnProperties)
        ' idSignatureCountPerMonth is the only column flagged True. All five columns are int,
        ' matching the Integer properties.
        databaseOSCO.Add(New sqlColumnProperties("idSignatureCountPerMonth", dbTypes.int, True))
        databaseOSCO.Add(New sqlColumnProperties("yyyymm", dbTypes.int, False))
        databaseOSCO.Add(New sqlColumnProperties("idDistributor", dbTypes.int, False))
        databaseOSCO.Add(New sqlColumnProperties("idCompany", dbTypes.int, False))
        databaseOSCO.Add(New sqlColumnProperties("totalCount", dbTypes.int, False))
        Return databaseOSCO
    End Function

    Public Overrides Function getObjectType() As System.Type
        Return GetType(SignatureCountPerMonthObj)
    End Function
    ''' <summary>
    ''' Sets databaseName; the parameterless constructor leaves it at the base class value.
    ''' </summary>
    Public Sub New(pDatabaseName As String)
        databaseName = pDatabaseName
    End Sub
    Public Sub New()

    End Sub
End Class

''' <summary>
''' DataContract serializes only the DataMember properties under their property names. Serializable
''' lets binary serialization copy the private fields.
''' </summary>
<DataContract>
<Serializable>
Public Class SignatureCountPerMonthObj
    ''' <summary>
    ''' Same names and order as the mapped columns.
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

    Public Overrides Function ToString() As String


        ' Joins the five values with " --- ". For example, values 5, 7, 2, 3 and 40 give "5 --- 7
        ' --- 2 --- 3 --- 40".
        Return idSignatureCountPerMonth.ToString & " --- " & yyyymm.ToString & " --- " & idDistributor.ToString & " --- " & idCompany.ToString & " --- " & totalCount.ToString

    End Function

End Class
