Imports System.Runtime.Serialization

''' <summary>
''' Instance of data to be stored on Distributors table
''' </summary>
''' <remarks></remarks>
<DataContract(), Serializable()> _
Public Class Distributor

    Private _Companies As List(Of Company)
    ''' <summary>
    ''' The database the distributor was read from, where its Companies, parent and children are
    ''' read too. Nothing means the default one. It is neither a column nor serialized.
    ''' </summary>
    Friend databaseName As String
    ''' <summary>
    ''' Child Company collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property Companies As List(Of Company)
        Get
            ' Every read runs a new query through a CompaniesBrain on the database the
            ' distributor was read from. The setter discards values, so a deserialized list is
            ' dropped, and the field only keeps the last result.
            Dim brain As CompaniesBrain = New CompaniesBrain(Me.databaseName)
            Me._Companies = brain.getCompanysForDistributor(Me.idDistributor)
            Return Me._Companies
        End Get
        Set(value As List(Of Company))
            'Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Distributor identifier
    ''' </summary>
    Private _idDistributor As Integer
    ''' <summary>
    ''' Distributor identifier
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property idDistributor As Integer
        Get
            Return _idDistributor
        End Get
        Set(value As Integer)
            _idDistributor = value
        End Set
    End Property

    ''' <summary>
    ''' Distributor's write name or code
    ''' </summary>
    Private _name As String
    ''' <summary>
    ''' Distributor's write name or code
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Private _CIF As String
    ''' <summary>
    ''' Distributor's CIF
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property CIF As String
        Get
            Return _CIF
        End Get
        Set(value As String)
            _CIF = value
        End Set
    End Property

    ''' <summary>
    ''' Distributor mail
    ''' </summary>
    Private _mail As String
    ''' <summary>
    ''' Distributor mail
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property mail As String
        Get
            Return _mail
        End Get
        Set(value As String)
            _mail = value
        End Set
    End Property

    ''' <summary>
    ''' List of mails that can't access to the client and in some cases are warned of important events (internal use).
    ''' </summary>
    Private _contactMails As String
    ''' <summary>
    ''' Distributor contact mails
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property contactMails As String
        Get
            Return _contactMails
        End Get
        Set(value As String)
            _contactMails = value
        End Set
    End Property


    ''' <summary>
    ''' -1 means this distributor has no parent; see parentDistributorObj.
    ''' </summary>
    Private _parentDistributor As Integer
    ''' <summary>
    ''' Parent Distributor identifier
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property parentDistributor As Integer
        Get
            Return _parentDistributor
        End Get
        Set(value As Integer)
            _parentDistributor = value
        End Set
    End Property

    ''' <summary>
    ''' Parent Distributor
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property parentDistributorObj As Distributor
        Get
            ' -1 marks a top-level distributor and returns Nothing without a query. An id that
            ' matches no row also yields Nothing, through getDistributor.
            If Me.parentDistributor = -1 Then
                Return Nothing
            End If

            Dim brain As DistributorsBrain = New DistributorsBrain(Me.databaseName)
            Return brain.getDistributor(Me.parentDistributor)
        End Get
        Set(value As Distributor)
            'Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Child Distributors
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property childDistributors As List(Of Distributor)
        Get
            ' Each read queries again, on the distributor's own database. The result is Nothing
            ' when there are no children, so callers must test for Nothing before iterating.
            Dim brain As DistributorsBrain = New DistributorsBrain(Me.databaseName)
            Return brain.getChildDistributors(Me.idDistributor)
        End Get
        Set(value As List(Of Distributor))
            'Intentionally do nothing
        End Set
    End Property

    ''' <summary>
    ''' Password hash
    ''' </summary>
    Private _passwordHash As String
    ''' <summary>
    ''' Password hash
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property passwordHash As String
        Get
            Return _passwordHash
        End Get
        Set(value As String)
            _passwordHash = value
        End Set
    End Property

    ''' <summary>
    ''' Password salt
    ''' </summary>
    Private _passwordSalt As String
    ''' <summary>
    ''' Password salt
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property passwordSalt As String
        Get
            Return _passwordSalt
        End Get
        Set(value As String)
            _passwordSalt = value
        End Set
    End Property

    Private _logoBase64 As String
    ''' <summary>
    ''' Distributor's logo
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property logoBase64() As String
        Get
            Return _logoBase64
        End Get
        Set(value As String)
            _logoBase64 = value
        End Set
    End Property

    Private _enabled As Boolean
    ''' <summary>
    ''' Is Distributor enabled?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
        End Set
    End Property

    Private _other As DistributorOtherInfo
    ''' <summary>
    ''' Other information
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property other() As DistributorOtherInfo
        Get
            Return _other
        End Get
        Set(value As DistributorOtherInfo)
            _other = value
        End Set
    End Property

    ''' <summary>
    ''' Returns class's property values in a string, separated by " --- ".
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This sequence is used to fill the data in a string as csv file.
    ''' As it's possible find " --- " in a string, when this method is used to parse 
    ''' information to csv, the information gets unrecoverable fast.</remarks>
    Public Overrides Function ToString() As String
        ' A Nothing name, CIF, mail, hash, salt, logo or other is written as an empty value.
        ' contactMails and the Companies list are not included.
        Return Me.idDistributor.ToString & " --- " & _
                Me.name?.ToString & " --- " & _
                Me.CIF?.ToString & " --- " & _
                Me.mail?.ToString & " --- " & _
                Me.parentDistributor.ToString & " --- " & _
                Me.passwordHash?.ToString & " --- " & _
                Me.passwordSalt?.ToString & " --- " & _
                Me.logoBase64?.ToString & " --- " & _
                Me.enabled.ToString & " --- " & _
                Me.other?.ToString
    End Function


    ''' <summary>
    ''' Every member except contactMails matches a column name in Distributors.
    ''' </summary>
    Enum propertyNames
        idDistributor
        name
        mail
        parentDistributor
        passwordHash
        passwordSalt
        logoBase64
        enabled
        other
        CIF
    End Enum

    ''' <summary>
    ''' This method lets know if a company belongs to a distributor relying on the administrator hierarchy.
    ''' </summary>
    ''' <param name="idCompany">Company's identifier</param>
    ''' <param name="dist">Distributor where apparently is placed the company</param>
    ''' <returns>True if the Company belongs the Distributor, False if not.</returns>
    ''' <remarks></remarks>
    Public Shared Function companyBelongsToDistributor(idCompany As Integer, dist As Distributor) As Boolean
        ' Depth-first search: the distributor's own companies are checked first, then each
        ' child subtree, returning True on the first hit. Each level runs a query for its
        ' companies and reads childDistributors twice, which is two more queries. dist must
        ' not be Nothing, and parent links must not form a cycle or the recursion never ends.
        If Not (dist.Companies.Find(Function(x) x.idCompany = idCompany) Is Nothing) Then
            Return True
        Else
            ' This test is needed because getChildDistributors returns Nothing, not an empty
            ' list, for a distributor with no children.
            If Not (dist.childDistributors Is Nothing) Then
                For Each cDist As Distributor In dist.childDistributors
                    If companyBelongsToDistributor(idCompany, cDist) Then Return True
                Next
            End If

            Return False
        End If
    End Function


End Class
