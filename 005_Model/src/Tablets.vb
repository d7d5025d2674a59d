' Maps tablet devices to a database table and provides create, read, update and delete through the
' DAL persistentList base. Tablets declares the columns and the row type, and Tablet is the row
' that is held in memory and serialized. TabletsBrain wraps one Tablets list and follows each add,
' update or remove on it with a call to synchronize. Queries build their column names from
' Tablet.propertyNames, so those enum members must stay equal to the column names declared in
' Tablets. The active flag is not stored; it is derived from lastActiveDate each time it is read.
Imports System.Runtime.Serialization
Imports DAL

Public Class Tablets
	Inherits DAL.persistentList

	''' <summary>
	''' Column list handed to the DAL. idTablet is the only entry passed True as the third argument,
	''' and these names are the same ones the query methods build from Tablet.propertyNames.
	''' </summary>
	Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of DAL.sqlColumnProperties)
		Dim list As System.Collections.Generic.List(Of DAL.sqlColumnProperties) = New System.Collections.Generic.List(Of DAL.sqlColumnProperties)
		list.Add(New DAL.sqlColumnProperties("idTablet", DAL.dbTypes.int, True))
		list.Add(New DAL.sqlColumnProperties("userMail", DAL.dbTypes.varchar, False))
		list.Add(New DAL.sqlColumnProperties("tabletName", DAL.dbTypes.varchar, False))
		list.Add(New DAL.sqlColumnProperties("appVersion", DAL.dbTypes.varchar, False))
		list.Add(New DAL.sqlColumnProperties("deviceToken", DAL.dbTypes.varchar, False))
		list.Add(New DAL.sqlColumnProperties("lastActiveDate", DAL.dbTypes.datetime, False))
		Return list
	End Function

	''' <summary>
	''' TabletsBrain casts the rows returned by list to Tablet, so this type must stay in step with
	''' those casts.
	''' </summary>
	Public Overrides Function getObjectType() As System.Type
		Return GetType(Tablet)
	End Function


	''' <summary>
	''' Sets the base databaseName. The parameterless constructor below leaves databaseName as the
	''' base class has it.
	''' </summary>
	Public Sub New(pDatabaseName As String)
        MyBase.databaseName = pDatabaseName
    End Sub

	Public Sub New()

	End Sub

End Class

<Serializable(), DataContractAttribute()> Public Class Tablet

    Private _idTablet As Integer
    Private _userMail As String
    Private _tabletName As String
    Private _appVersion As String
    Private _deviceToken As String
    Private _lastActiveDate As Date


	<DataMember()> Public Property idTablet() As Integer
		Get
			Return _idTablet
		End Get
		Set(ByVal value As Integer)
			_idTablet = value
		End Set
	End Property
	<DataMember()> Public Property userMail() As String
		Get
			Return _userMail
		End Get
		Set(ByVal value As String)
			_userMail = value
		End Set
	End Property
	<DataMember()> Public Property tabletName() As String
		Get
			Return _tabletName
		End Get
		Set(ByVal value As String)
			_tabletName = value
		End Set
	End Property
	<DataMember()> Public Property appVersion() As String
		Get
			Return _appVersion
		End Get
		Set(ByVal value As String)
			_appVersion = value
		End Set
	End Property
    <DataMember()> Public Property deviceToken() As String
        Get
            Return _deviceToken
        End Get
        Set(ByVal value As String)
            _deviceToken = value
        End Set
    End Property
    <DataMember()> Public Property lastActiveDate() As Date
        Get
            Return _lastActiveDate
        End Get
        Set(ByVal value As Date)
            _lastActiveDate = value
        End Set
    End Property

    ''' <summary>
    ''' True when lastActiveDate is less than 15 seconds before the current local time. A device
    ''' last active 10 s ago gives True and one last active 20 s ago gives False. A lastActiveDate
    ''' in the future gives a negative span and therefore True.
    ''' </summary>
    <DataMember()> Public Property active() As Boolean
        Get
            Return Now().Subtract(Me.lastActiveDate).TotalSeconds < 15
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' Joins the stored fields with " --- " in declaration order; active is left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.idTablet.ToString + " --- " +
        Me.userMail.ToString + " --- " +
        Me.tabletName.ToString + " --- " +
        Me.appVersion.ToString + " --- " +
        Me.deviceToken.ToString + " --- " +
        Me.lastActiveDate.ToString
    End Function

    ''' <summary>
    ''' TabletsBrain turns these member names into column names with ToString in its conditions and
    ''' updates, so renaming a member changes the column that is queried. active has no member
    ''' because it is not a column.
    ''' </summary>
    Enum propertyNames
        idTablet
        userMail
        tabletName
        appVersion
        deviceToken
        lastActiveDate
    End Enum
End Class

Public Class TabletsBrain

	Private _oTablets As Tablets

	Public Property oTablets() As Tablets
		Get
			Return _oTablets
		End Get
		Set(ByVal value As Tablets)
			_oTablets = value
		End Set
	End Property

    Sub New()
        Me.oTablets = New Tablets
    End Sub

	Sub New(ByVal databaseName As String)
        Me.oTablets = New Tablets(databaseName)
    End Sub

    ''' <summary>
    ''' Builds a Tablet with no idTablet set and adds it, then calls synchronize with True as the
    ''' first argument. A failed DALOperationResult is raised as an Exception that carries the DAL's
    ''' message.
    ''' </summary>
    Public Sub addTablet(userMail As String, tabletName As String, appVersion As String, deviceToken As String, lastActiveDate As Date)
        Me.oTablets.add(New Tablet With {
                .userMail = userMail,
                .tabletName = tabletName,
                .appVersion = appVersion,
                .deviceToken = deviceToken,
                .lastActiveDate = lastActiveDate
            }, True)
        Dim res As DALOperationResult = Me.oTablets.synchronize(True, False)
        If Not res.success Then Throw New Exception(res.errorMessage)
    End Sub

    ''' <summary>
    ''' Follows the same add-then-synchronize path for a Tablet the caller has built, and raises the
    ''' same exception on failure.
    ''' </summary>
    Public Sub addTablet(Tablet As Tablet)
		Me.oTablets.add(Tablet, True)
        Dim res As DALOperationResult = Me.oTablets.synchronize(True, False)
        If Not res.success Then Throw New Exception(res.errorMessage)
    End Sub


	''' <summary>
	''' Throws before anything is written if the id differs from newTablet.idTablet. Otherwise all
	''' five non-key columns are overwritten for the row with that id.
	''' </summary>
	Public Sub updateTablet(idTablet As Integer, newTablet As Tablet)
		If idTablet <> newTablet.idTablet Then Throw New Exception("No se puede modificar el parámetro identificador.")

		Me.oTablets.update(New String() {
					 Tablet.propertyNames.userMail.ToString,
					 Tablet.propertyNames.tabletName.ToString,
					 Tablet.propertyNames.appVersion.ToString,
                     Tablet.propertyNames.deviceToken.ToString,
                     Tablet.propertyNames.lastActiveDate.ToString
                }, New Object() {
					 newTablet.userMail,
					 newTablet.tabletName,
					 newTablet.appVersion,
                     newTablet.deviceToken,
                     newTablet.lastActiveDate
                }, New selectCondition() {New selectCondition(Tablet.propertyNames.idTablet.ToString, selectCondition.operatorEnum.equals, idTablet)})

		Dim res As DALOperationResult = Me.oTablets.synchronize(False, False)
		If Not res.success Then Throw New Exception(res.errorMessage)
	End Sub

	''' <summary>
	''' With the defaults, returns up to 999999999 rows starting at offset 0, sorted ascending by
	''' idTablet. orderByField is passed to the DAL as a column name.
	''' </summary>
	Public Function getAllTablet(Optional ByVal order As sortResultsCondition.orderWay = sortResultsCondition.orderWay.asc, Optional ByVal offset As Integer = 0, Optional ByVal numresults As Integer = 999999999, Optional ByVal orderByField As String = "idTablet") As List(Of Tablet)
        Dim lista As List(Of Object) = Me.oTablets.list(New sortResultsCondition(numresults, orderByField, order, offset))

        Return lista.ConvertAll(Function(x) DirectCast(x, Tablet))
    End Function

    Public Function getTablet(idTablet As Integer) As Tablet

        ' Returns the first row with a matching idTablet, or Nothing when no row matches.
        Dim lista As List(Of Object) = Me.oTablets.list(New selectCondition() {New selectCondition(Tablet.propertyNames.idTablet.ToString, selectCondition.operatorEnum.equals, idTablet)})
        Dim retList As List(Of Tablet) = lista.ConvertAll(Function(x) DirectCast(x, Tablet))
        If retList.Count > 0 Then
            Return retList(0)
        Else
            Return Nothing
        End If

    End Function

    Public Function getTabletByName(userMail As String, tabletName As String) As Tablet
        ' Both conditions go in one array. Returns the first row that matches, or Nothing.
        Dim lista As List(Of Object) = Me.oTablets.list(New selectCondition() {
                                                        New selectCondition(Tablet.propertyNames.userMail.ToString, selectCondition.operatorEnum.equals, userMail),
                                                        New selectCondition(Tablet.propertyNames.tabletName.ToString, selectCondition.operatorEnum.equals, tabletName)
                                                        })

        Dim retList As List(Of Tablet) = lista.ConvertAll(Function(x) DirectCast(x, Tablet))
        If retList.Count > 0 Then
            Return retList(0)
        Else
            Return Nothing
        End If
    End Function

    Public Function getTabletsByMail(userMail As String) As List(Of Tablet)
        Dim lista As List(Of Object) = Me.oTablets.list(New selectCondition() {
                                                        New selectCondition(Tablet.propertyNames.userMail.ToString, selectCondition.operatorEnum.equals, userMail)
                                                        })

        ' Never returns Nothing: when no row matches, the caller gets an empty list.
        Dim retList As List(Of Tablet) = lista.ConvertAll(Function(x) DirectCast(x, Tablet))
        If retList.Count > 0 Then
            Return retList
        Else
            Return New List(Of Tablet)
        End If
    End Function

    Public Function searchTablet(Optional ByVal order As sortResultsCondition.orderWay = sortResultsCondition.orderWay.asc, Optional ByVal offset As Integer = 0, Optional ByVal numresults As Integer = 999999999, Optional ByVal conditions As selectCondition() = Nothing, Optional ByVal orderByField As String = "idTablet") As List(Of Tablet)
        ' If conditions is Nothing it becomes an empty array, so only sorting and paging apply.
        Dim lista As List(Of Object) = Me.oTablets.list(New sortResultsCondition(numresults, orderByField, order, offset), If(conditions, New selectCondition() {}))

        Return lista.ConvertAll(Function(x) DirectCast(x, Tablet))
    End Function

    Public Sub removeTablet(idTablet As Integer)
        ' Removes the rows by idTablet, then calls synchronize with False as the first argument,
        ' as updateTablet does.
        Me.oTablets.remove(New selectCondition() {New selectCondition(Tablet.propertyNames.idTablet.ToString, selectCondition.operatorEnum.equals, idTablet)})
        Me.oTablets.synchronize(False, False)
    End Sub
End Class
