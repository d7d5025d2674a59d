' Stores hash records for signed documents and reads them back. SignedDocumentHash holds one
' record: the original hash, the signed hash, the user id and the signature date.
' SignedDocumentHashes subclasses DAL.persistentList, maps those properties to columns and reports
' the record type. SignedDocumentHashesBrain owns one such list. Adding a record writes it to the
' store at once, and each query builds DAL sort and select conditions, then casts the returned
' objects back to SignedDocumentHash.
Imports System.Runtime.Serialization
Imports DAL

''' <summary>
''' Both attributes are present: DataContract serialization picks up only the DataMember properties,
''' and Serializable covers serializers that read fields.
''' </summary>
<Serializable> <DataContract> Public Class SignedDocumentHash
    Private _OriginalDocumentHash As String
    <DataMember> Public Property OriginalDocumentHash As String
        Get
            Return Me._OriginalDocumentHash
        End Get
        Set(ByVal value As String)
            _OriginalDocumentHash = value
        End Set
    End Property

    Private _SignedDocumentHash As String
    ''' <summary>
    ''' Holds the signed document hash, under the same name as its column.
    ''' </summary>
    <DataMember> Public Property SignedDocumentHash As String
        Get
            Return Me._SignedDocumentHash
        End Get
        Set(ByVal value As String)
            _SignedDocumentHash = value
        End Set
    End Property

    Private _userId As String
    <DataMember> Public Property userId As String
        Get
            Return Me._userId
        End Get
        Set(ByVal value As String)
            _userId = value
        End Set
    End Property

    Private _SignatureDate As DateTime
    <DataMember> Public Property SignatureDate As DateTime
        Get
            Return Me._SignatureDate
        End Get
        Set(ByVal value As DateTime)
            _SignatureDate = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Throws NullReferenceException when SignedDocumentHash or userId is Nothing. The date is formatted
        ' with the current culture.
        Return Me.SignedDocumentHash.ToString + " --- " + Me.userId.ToString + " --- " + Me.SignatureDate.ToString
    End Function

    ''' <summary>
    ''' Each member name becomes a column name through ToString, so renaming a member or its
    ''' property breaks the column mapping.
    ''' </summary>
    Public Enum propertyNames
        SignedDocumentHash
        userId
        SignatureDate
    End Enum

End Class
Public Class SignedDocumentHashesBrain
    Private _oSignedDocumentHashes As SignedDocumentHashes
    Public Property oSignedDocumentHashes As SignedDocumentHashes
        Get
            Return Me._oSignedDocumentHashes
        End Get
        Set(ByVal value As SignedDocumentHashes)
            _oSignedDocumentHashes = value
        End Set
    End Property
    ''' <summary>
    ''' With no database name, the list keeps whatever database the base persistentList defaults to.
    ''' </summary>
    Public Sub New()
        Me.oSignedDocumentHashes = New SignedDocumentHashes()
    End Sub
    Public Sub New(ByVal databaseName As String)
        Me.oSignedDocumentHashes = New SignedDocumentHashes(databaseName)
    End Sub
    ''' <summary>
    ''' The record is added to the in-memory list and then synchronize(True) is called right away. A
    ''' failed result becomes a plain Exception that carries the DAL error message.
    ''' </summary>
    Public Sub addSignedDocumentHash(ByVal OriginalDocumentHash As String, ByVal SignedDocumentHash As String, ByVal userId As String, ByVal SignatureDate As DateTime)
        oSignedDocumentHashes.add(New SignedDocumentHash With {.OriginalDocumentHash = OriginalDocumentHash, .SignedDocumentHash = SignedDocumentHash, .userId = userId, .SignatureDate = SignatureDate})
        Dim operationResult As DALOperationResult = oSignedDocumentHashes.synchronize(True)
        If operationResult.success = False Then
            Throw New Exception(operationResult.errorMessage)
        End If
    End Sub
    ''' <summary>
    ''' With the defaults, results are sorted ascending by SignedDocumentHash starting at offset 0,
    ''' and the row limit of 999999999 works as no limit. The arguments go to sortResultsCondition
    ''' in the order count, field, direction, offset.
    ''' </summary>
    Public Function getAllSignedDocumentHash(Optional ByVal order As DAL.sortResultsCondition.orderWay = sortResultsCondition.orderWay.asc, Optional ByVal offset As Integer = 0, Optional ByVal numresults As Integer = 999999999, Optional ByVal orderByField As String = "SignedDocumentHash") As List(Of SignedDocumentHash)
        Dim list As List(Of Object) = oSignedDocumentHashes.list(New DAL.sortResultsCondition(numresults, orderByField, order, offset))
        ' CType throws InvalidCastException if the list returns any object that is not a
        ' SignedDocumentHash.
        Return list.ConvertAll(Function(x) CType(x, SignedDocumentHash))
    End Function
    Public Function getAllSignedDocumentHashByUserId(ByVal userId As String, Optional ByVal order As DAL.sortResultsCondition.orderWay = sortResultsCondition.orderWay.asc, Optional ByVal offset As Integer = 0, Optional ByVal numresults As Integer = 999999999, Optional ByVal orderByField As String = "SignedDocumentHash") As List(Of SignedDocumentHash)
        ' Adds an equality filter on the userId column to the same sorting and paging as
        ' getAllSignedDocumentHash.
        Dim list As List(Of Object) = oSignedDocumentHashes.list(New DAL.sortResultsCondition(numresults, orderByField, order, offset), New DAL.selectCondition("userId", DAL.selectCondition.operatorEnum.equals, userId))
        Return list.ConvertAll(Function(x) CType(x, SignedDocumentHash))
    End Function
    ''' <summary>
    ''' Returns Nothing when no row matches. When several rows share the hash, the first one the
    ''' list returns wins, with no explicit sort applied.
    ''' </summary>
    Public Function getSignedDocumentHash(ByVal SignedDocumentHash As String) As SignedDocumentHash
        Dim list As List(Of Object) = oSignedDocumentHashes.list(New DAL.selectCondition("SignedDocumentHash", DAL.selectCondition.operatorEnum.equals, SignedDocumentHash))
        Dim objList As List(Of SignedDocumentHash) = list.ConvertAll(Function(x) CType(x, SignedDocumentHash))
        If objList.Count > 0 Then
            Return objList.Item(0)
        Else
            Return Nothing
        End If
    End Function
End Class
Public Class SignedDocumentHashes
    Inherits DAL.persistentList
    ''' <summary>
    ''' Declares the columns in the order OriginalDocumentHash, SignedDocumentHash, userId, then
    ''' SignatureDate. The first three are VARCHAR and the date is datetime.
    ''' </summary>
    Public Overrides Function databaseTypesOfObjectProperties() As List(Of sqlColumnProperties)
        Dim l As New List(Of sqlColumnProperties)
        l.Add(New DAL.sqlColumnProperties("OriginalDocumentHash", DAL.dbTypes.VARCHAR, False))
        l.Add(New DAL.sqlColumnProperties(SignedDocumentHash.propertyNames.SignedDocumentHash.ToString, DAL.dbTypes.VARCHAR, False))
        l.Add(New DAL.sqlColumnProperties(SignedDocumentHash.propertyNames.userId.ToString, DAL.dbTypes.VARCHAR, False))
        l.Add(New DAL.sqlColumnProperties(SignedDocumentHash.propertyNames.SignatureDate.ToString, DAL.dbTypes.datetime, False))
        Return l
    End Function
    ''' <summary>
    ''' Reports SignedDocumentHash as the element type, which the Brain's casts depend on.
    ''' </summary>
    Public Overrides Function getObjectType() As System.Type
        Return GetType(SignedDocumentHash)
    End Function
    Public Sub New(ByVal pDatabaseName As String)
        MyBase.New()
        ' The database name is set only after the base constructor has run.
        MyBase.databaseName = pDatabaseName
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub
End Class
