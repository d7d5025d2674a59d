' Stores access tokens in a database table through the DAL persistentList base and issues new
' tokens. Tokens declares the columns and the row type, and defaults to a fixed database name.
' Token is the row, with derived flags and a company lookup. TokensBrain wraps one Tokens list and
' follows each add, update or remove on it with a call to synchronize. An idCompany of -1 marks a
' distributor token, and an idAlternativeLogin above -1 marks an alternative-login token; addToken
' defaults idAlternativeLogin to -1.
Imports System.Runtime.Serialization
Imports DAL

Public Class Tokens
	Inherits DAL.persistentList

	''' <summary>
	''' Table mapping for Token. Only idToken passes True as the third argument. company and the
	''' Boolean flags are not declared columns.
	''' </summary>
	Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of DAL.sqlColumnProperties)
		Dim list As System.Collections.Generic.List(Of DAL.sqlColumnProperties) = New System.Collections.Generic.List(Of DAL.sqlColumnProperties)
		list.Add(New DAL.sqlColumnProperties("idToken", DAL.dbTypes.int, True))
		list.Add(New DAL.sqlColumnProperties("userId", DAL.dbTypes.varchar, False))
		list.Add(New DAL.sqlColumnProperties("token", DAL.dbTypes.varchar, False))
		list.Add(New DAL.sqlColumnProperties("generated", DAL.dbTypes.datetime, False))
        list.Add(New DAL.sqlColumnProperties("idDistributor", DAL.dbTypes.int, False))
        list.Add(New DAL.sqlColumnProperties("idCompany", DAL.dbTypes.int, False))
        list.Add(New DAL.sqlColumnProperties("idAlternativeLogin", DAL.dbTypes.int, False))
        Return list
	End Function

	''' <summary>
	''' TokensBrain casts the rows returned by list to Token, so this type must stay in step with
	''' those casts.
	''' </summary>
	Public Overrides Function getObjectType() As System.Type
		Return GetType(Token)
	End Function


	Public Sub New(pDatabaseName As String)
        MyBase.databaseName = pDatabaseName
    End Sub

	''' <summary>
	''' Unlike Tablets, the parameterless constructor sets a fixed database name, and TokensBrain
	''' uses this constructor.
	''' </summary>
	Public Sub New()
        MyBase.databaseName = "APIFirmas"
    End Sub

End Class

<Serializable(), DataContractAttribute()> Public Class Token

    Private _idToken As Integer
    Private _token As String
    Private _userId As String
    Private _generated As Date
    Private _idDistributor As Integer
    Private _idCompany As Integer


	<DataMember()> Public Property idToken() As Integer
		Get
			Return _idToken
		End Get
		Set(ByVal value As Integer)
			_idToken = value
		End Set
	End Property
	<DataMember()> Public Property token() As String
		Get
			Return _token
		End Get
		Set(ByVal value As String)
			_token = value
		End Set
	End Property
	<DataMember()> Public Property userId() As String
		Get
			Return _userId
		End Get
		Set(ByVal value As String)
			_userId = value
		End Set
	End Property
	<DataMember()> Public Property generated() As Date
		Get
			Return _generated
		End Get
		Set(ByVal value As Date)
			_generated = value
		End Set
	End Property
    <DataMember()> Public Property idDistributor() As Integer
        Get
            Return _idDistributor
        End Get
        Set(ByVal value As Integer)
            _idDistributor = value
        End Set
    End Property
    <DataMember()> Public Property idCompany() As Integer
        Get
            Return _idCompany
        End Get
        Set(ByVal value As Integer)
            _idCompany = value
        End Set
    End Property

    ''' <summary>
    ''' Each read creates a new CompaniesBrain and looks up idCompany; any exception gives Nothing.
    ''' Because this property is a DataMember, serializing a Token runs this lookup.
    ''' </summary>
    <DataMember()> Public Property company() As Company
        Get
            Try
                Dim cb As New CompaniesBrain()
                Return cb.getCompany(Me.idCompany)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set
        End Set
    End Property

    Private _idAlternativeLogin As Integer
    <DataMember()> Public Property idAlternativeLogin() As Integer
        Get
            Return _idAlternativeLogin
        End Get
        Set(ByVal value As Integer)
            _idAlternativeLogin = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from idAlternativeLogin: -1, the addToken default, gives False, while 0 or above
    ''' gives True.
    ''' </summary>
    <DataMember()> Public Property isAlternativeToken As Boolean
        Get
            Return idAlternativeLogin > -1
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' True only when idCompany is exactly -1, the value passed to addToken for distributor tokens.
    ''' </summary>
    <DataMember()> Public Property isDistributorToken() As Boolean
        Get
            Return Me.idCompany = -1
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' generated starts at the construction time, so a Token built without setting it still carries
    ''' a creation time.
    ''' </summary>
    Sub New()
        Me.generated = Now()
    End Sub

    ''' <summary>
    ''' Joins the id, token text, generation time, distributor and company with " --- "; userId and
    ''' idAlternativeLogin are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.idToken.ToString + " --- " +
        Me.token.ToString + " --- " +
        Me.generated.ToString + " --- " +
        Me.idDistributor.ToString + " --- " +
        Me.idCompany.ToString
    End Function

    ''' <summary>
    ''' TokensBrain turns these member names into column names with ToString in its conditions and
    ''' updates, so renaming a member changes the column that is queried. userId and
    ''' idAlternativeLogin have no member here.
    ''' </summary>
    Enum propertyNames
        idToken
        token
        generated
        idDistributor
        idCompany
    End Enum
End Class

Public Class TokensBrain

	Private _oTokens As Tokens

	Public Property oTokens() As Tokens
		Get
			Return _oTokens
		End Get
		Set(ByVal value As Tokens)
			_oTokens = value
		End Set
	End Property

    Sub New()
        Me.oTokens = New Tokens
    End Sub

    ''' <summary>
    ''' The token text is a new GUID in its default 36-character hyphenated form. Pass idCompany -1
    ''' for a distributor token. Throws with the DAL message if the token could not be stored.
    ''' </summary>
    Public Function addToken(userId As String, idDistributor As Integer, idCompany As Integer, Optional idAlternativeLogin As Integer = -1) As Token
        Dim tok As String = Guid.NewGuid.ToString
        ' This sets generated again, replacing the constructor's value with a nearly identical
        ' time.
        Dim j As New Token With {
            .token = tok,
            .idAlternativeLogin = idAlternativeLogin,
            .generated = Now(),
            .idDistributor = idDistributor,
                .idCompany = idCompany,
                .userId = userId
            }
        Me.oTokens.add(j, True)
        Dim res As DALOperationResult = Me.oTokens.synchronize(True, False)
        If Not res.success Then Throw New Exception(res.errorMessage)

        Return j
    End Function

    ''' <summary>
    ''' Stores a Token the caller has built, exactly as given, without generating a token string. A
    ''' failure is raised as an Exception that carries the DAL message.
    ''' </summary>
    Public Sub addToken(Token As Token)
        Me.oTokens.add(Token, True)
        Dim res As DALOperationResult = Me.oTokens.synchronize(True, False)
        If Not res.success Then Throw New Exception(res.errorMessage)
    End Sub


    ''' <summary>
    ''' Throws before any write if the ids differ. Only token, generated, idDistributor and
    ''' idCompany are written; userId and idAlternativeLogin keep their stored values.
    ''' </summary>
    Public Sub updateToken(idToken As String, newToken As Token)
        If idToken <> newToken.idToken Then Throw New Exception("No se puede modificar el parámetro identificador.")

        Me.oTokens.update(New String() {
                     Token.propertyNames.token.ToString,
                     Token.propertyNames.generated.ToString,
                    Token.propertyNames.idDistributor.ToString,
                    Token.propertyNames.idCompany.ToString
                }, New Object() {
                     newToken.token,
                     newToken.generated,
                    newToken.idDistributor,
                newToken.idCompany
                }, New selectCondition() {New selectCondition(Token.propertyNames.idToken.ToString, selectCondition.operatorEnum.equals, idToken)})

        Me.oTokens.synchronize(False, False)
    End Sub

	''' <summary>
	''' With the defaults, returns up to 999999999 rows starting at offset 0, sorted ascending by
	''' idToken.
	''' </summary>
	Public Function getAllToken(Optional ByVal order As sortResultsCondition.orderWay = sortResultsCondition.orderWay.asc, Optional ByVal offset As Integer = 0, Optional ByVal numresults As Integer = 999999999, Optional ByVal orderByField As String = "idToken") As List(Of Token)
        Dim lista As List(Of Object) = Me.oTokens.list(New sortResultsCondition(numresults, orderByField, order, offset))

        Return lista.ConvertAll(Function(x) DirectCast(x, Token))
    End Function

    Public Function getToken(token As String) As Token

        ' Matches on the token text, not on idToken. Returns the first matching row, or Nothing.
        Dim lista As List(Of Object) = Me.oTokens.list(New selectCondition() {New selectCondition(Model.Token.propertyNames.token.ToString, selectCondition.operatorEnum.equals, token)})
        Dim retList As List(Of Token) = lista.ConvertAll(Function(x) DirectCast(x, Token))
        If retList.Count > 0 Then
            Return retList(0)
        Else
            Return Nothing
        End If

    End Function

    Public Function getTokenByToken(token As String) As Token
        ' Matches on the token text as well. Returns the first matching row, or Nothing.
        Dim lista As List(Of Object) = Me.oTokens.list(New selectCondition() {New selectCondition(Model.Token.propertyNames.token.ToString, selectCondition.operatorEnum.equals, token)})

        Dim retList As List(Of Token) = lista.ConvertAll(Function(x) DirectCast(x, Token))
        If retList.Count > 0 Then
            Return retList(0)
        Else
            Return Nothing
        End If
    End Function

    Public Function searchToken(Optional ByVal order As sortResultsCondition.orderWay = sortResultsCondition.orderWay.asc, Optional ByVal offset As Integer = 0, Optional ByVal numresults As Integer = 999999999, Optional ByVal conditions As selectCondition() = Nothing, Optional ByVal orderByField As String = "idToken") As List(Of Token)
        ' If conditions is Nothing it becomes an empty array, leaving only sorting and paging.
        Dim lista As List(Of Object) = Me.oTokens.list(New sortResultsCondition(numresults, orderByField, order, offset), If(conditions, New selectCondition() {}))

        Return lista.ConvertAll(Function(x) DirectCast(x, Token))
    End Function

    Public Sub removeToken(idToken As Integer)
        ' Deletes the row by idToken, then calls synchronize with False as the first argument, as
        ' updateToken does.
        Me.oTokens.remove(New selectCondition() {New selectCondition(Token.propertyNames.idToken.ToString, selectCondition.operatorEnum.equals, idToken)})
        Me.oTokens.synchronize(False, False)
    End Sub

    Public Sub removeTokensForDistributor(idDistributor As Integer)
        ' Deletes every token whose idDistributor matches, whatever its idCompany.
        Me.oTokens.remove(New selectCondition() {New selectCondition(Token.propertyNames.idDistributor.ToString, selectCondition.operatorEnum.equals, idDistributor)})
        Me.oTokens.synchronize(False, False)
    End Sub
    Public Sub removeTokensForCompany(idCompany As Integer)
        ' Deletes every token with this idCompany. Passing -1 matches all distributor tokens,
        ' since they carry idCompany -1.
        Me.oTokens.remove(New selectCondition() {New selectCondition(Token.propertyNames.idCompany.ToString, selectCondition.operatorEnum.equals, idCompany)})
        Me.oTokens.synchronize(False, False)
    End Sub
    Public Function getTokensForDistributor(idDistributor As Integer) As List(Of Token)
        ' Returns every token with this idDistributor; when none match, the caller gets an empty
        ' list rather than Nothing.
        Dim lista As List(Of Object) = Me.oTokens.list(New selectCondition() {New selectCondition(Token.propertyNames.idDistributor.ToString, selectCondition.operatorEnum.equals, idDistributor)})

        Dim retList As List(Of Token) = lista.ConvertAll(Function(x) DirectCast(x, Token))
        Return retList
    End Function
End Class
