''' <summary>
''' Serves as a base for database-backed collections. Reads go straight to the database on every
''' access. add, remove and update only queue changes in memory, and synchronize later sends all of
''' them in one insert call on the connection. The table is named after the subclass's runtime type,
''' and the subclass supplies the row type and the column list used for reads, duplicate checks and
''' writes. Settings, database name and connection are built lazily on first use from
''' databaseConfigurationFolderPath and then kept, so overrides and setters must be in place before
''' the first query.
''' </summary>
<Serializable()>
Public MustInherit Class persistentList
    Private _databaseSettings As databaseSettings
    ''' <summary>
    ''' Built on first read from databaseConfigurationFolderPath. Replacing it later does not reach
    ''' a databaseName or connection already cached from the old settings.
    ''' </summary>
    Private Property databaseSettings As databaseSettings
        Get
            If _databaseSettings Is Nothing Then
                _databaseSettings = New databaseSettings(Me.databaseConfigurationFolderPath)
            End If
            Return _databaseSettings
        End Get
        Set(value As databaseSettings)
            _databaseSettings = value
        End Set
    End Property

    Private _databaseName As String
    Public Property databaseName As String
        Get
            ' In Visual Basic a Nothing string equals "", so both an unset name and one set to ""
            ' fall back to the settings' name, which is then cached.
            If _databaseName = "" Then
                _databaseName = Me.databaseSettings.DATABASE_NAME
            End If
            Return _databaseName
        End Get
        Set(value As String)
            _databaseName = value
        End Set
    End Property

    ''' <summary>
    ''' Subclasses override this to choose the configuration folder. It is read both when settings
    ''' are built and when the connection is built.
    ''' </summary>
    Public Overridable Function databaseConfigurationFolderPath() As String
        Return ""
    End Function

    Private _connection As DAL

    Private ReadOnly Property connection() As DAL
        Get
            If _connection Is Nothing Then
                ' Made once from the name and folder at that moment, so changing databaseName
                ' afterwards does not move an existing connection.
                _connection = DAL.defaultConnection(databaseName, Me.databaseConfigurationFolderPath)
            End If
            Return _connection
        End Get
    End Property

    Private ReadOnly Property name
        Get
            ' The runtime type name of the concrete subclass, passed as the table name to count,
            ' getList and createTableIfNotExists.
            Return Me.GetType.Name
        End Get
    End Property

    Public ReadOnly Property count As Long
        Get
            ' Counts stored rows with a fresh query on each read. Queued changes not yet
            ' synchronized are not included.
            Return connection.count(name)
        End Get
    End Property

    Private _list As List(Of Object)

    Private ReadOnly Property mutablelist(ByVal selectOrderConditions As sortResultsCondition, ParamArray conditions() As selectCondition) As List(Of Object)
        Get
            ' The column list is requested anew on every read, because synchronize empties the
            ' list it was given.
            Dim columnsPropertiesList As List(Of sqlColumnProperties) = databaseTypesOfObjectProperties()
            Return connection.getList(name, columnsPropertiesList, getObjectType(), selectOrderConditions, conditions)
        End Get
    End Property

    Private ReadOnly Property mutablelist(ParamArray conditions() As selectCondition) As List(Of Object)
        Get
            Dim columnsPropertiesList As List(Of sqlColumnProperties) = databaseTypesOfObjectProperties()
            Return connection.getList(name, columnsPropertiesList, getObjectType(), conditions)
        End Get
    End Property

    Public MustOverride Function getObjectType() As Type

    Public MustOverride Function databaseTypesOfObjectProperties() As List(Of sqlColumnProperties)


    Private _listOfAdditions As List(Of Object)

    ''' <summary>
    ''' Added objects wait here until synchronize, and are then sent together with the other queues.
    ''' </summary>
    Private ReadOnly Property listOfAdditions() As List(Of Object)
        Get
            If _listOfAdditions Is Nothing Then
                _listOfAdditions = New List(Of Object)
            End If
            Return _listOfAdditions
        End Get
    End Property

    Private _listOfRemovals As List(Of Object)

    Private ReadOnly Property listOfRemovals() As List(Of Object)
        Get
            If _listOfRemovals Is Nothing Then
                _listOfRemovals = New List(Of Object)
            End If
            Return _listOfRemovals
        End Get
    End Property

    Private _listOfNewUpdateValues As List(Of Object)

    ''' <summary>
    ''' The three update queues are parallel: each update call appends one entry to each, so one
    ''' index across them describes one update.
    ''' </summary>
    Private ReadOnly Property listOfNewUpdateValues() As List(Of Object)
        Get
            If _listOfNewUpdateValues Is Nothing Then
                _listOfNewUpdateValues = New List(Of Object)
            End If
            Return _listOfNewUpdateValues
        End Get
    End Property


    Private _listOfUpdateColumnNames As List(Of Object)
    Private ReadOnly Property listOfUpdateColumnNames() As List(Of Object)
        Get
            If _listOfUpdateColumnNames Is Nothing Then
                _listOfUpdateColumnNames = New List(Of Object)
            End If
            Return _listOfUpdateColumnNames
        End Get
    End Property


    Private _listOfUpdateConditions As List(Of selectCondition())
    Private ReadOnly Property listOfUpdateConditions() As List(Of selectCondition())
        Get
            If _listOfUpdateConditions Is Nothing Then
                _listOfUpdateConditions = New List(Of selectCondition())
            End If
            Return _listOfUpdateConditions
        End Get
    End Property


    Private _listOfRemoveConditions As List(Of selectCondition())
    ''' <summary>
    ''' Each entry is the whole condition array from one remove call.
    ''' </summary>
    Private ReadOnly Property listOfRemoveConditions() As List(Of selectCondition())
        Get
            If _listOfRemoveConditions Is Nothing Then
                _listOfRemoveConditions = New List(Of selectCondition())
            End If
            Return _listOfRemoveConditions
        End Get
    End Property

    ''' <summary>
    ''' Queries the database on every access, so pending add, remove and update calls are not
    ''' reflected until synchronize runs.
    ''' </summary>
    Public ReadOnly Property list(ByVal selectOrderConditions As sortResultsCondition, ParamArray conditions() As selectCondition) As List(Of Object)
        Get
            Return mutablelist(selectOrderConditions, conditions)
        End Get
    End Property

    Public ReadOnly Property list(ParamArray conditions() As selectCondition) As List(Of Object)
        Get
            Return mutablelist(conditions)
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Function synchronize(Optional ByVal createTableIfNotExists As Boolean = False, Optional ByVal checkColumnsAreCorrect As Boolean = False) As DALOperationResult
        Dim columnsPropertiesList As List(Of sqlColumnProperties) = databaseTypesOfObjectProperties()
        If createTableIfNotExists Then
            ' Creating the table comes before the insert so that the insert has a table to write
            ' to.
            connection.createTableIfNotExists(name, columnsPropertiesList)
        End If

        Dim res As DALOperationResult = connection.insert(name, listOfAdditions, listOfRemovals, listOfNewUpdateValues, listOfUpdateColumnNames, columnsPropertiesList, listOfUpdateConditions, listOfRemoveConditions)
        ' Reached only if insert returns, and whatever res reports, all queues are emptied: a
        ' refused change is reported in res and not sent again, where it would have every later
        ' change refused with it. If insert throws, the queued changes remain for the next attempt.
        Try
            listOfAdditions.Clear()
            listOfNewUpdateValues.Clear()
            listOfRemovals.Clear()
            listOfUpdateConditions.Clear()
            listOfUpdateColumnNames.Clear()
            listOfRemoveConditions.Clear()
            ' The column list from databaseTypesOfObjectProperties is emptied as well, and the
            ' next read asks for it again.
            columnsPropertiesList.Clear()
        Catch ex As Exception

        End Try

        Return res
    End Function

    ''' <summary>
    ''' With duplicates allowed the object is queued without any query.
    ''' </summary>
    Public Sub add(ByVal obj As Object, Optional ByVal allowDuplicates As Boolean = True)
        If allowDuplicates Then
            listOfAdditions.Add(obj)
        Else
            ' A stored row whose non-key columns all hold the same values is a duplicate. Values are
            ' compared serialized, so lists and other objects compare by content.
            Dim columns = databaseTypesOfObjectProperties().FindAll(Function(c) Not c.isPrimaryKey)
            ' Loads every stored row, with no conditions, for each call. Only stored rows are
            ' compared, so two equal objects added before one synchronize are both queued.
            For Each o As Object In Me.list
                ' CallByName reads each column by name, so every non-key column name must be a
                ' readable property on both objects. If every column is a primary key, the column
                ' list is empty, TrueForAll is true for the first stored row, and the object is
                ' dropped whenever the table holds any row. Example: with key Id, a stored row
                ' with Name "a" and Age 3 makes a new object with Name "a", Age 3 and any Id a
                ' duplicate.
                If columns.TrueForAll(Function(c) serializer.objectToString(CallByName(o, c.name, CallType.Get)) = serializer.objectToString(CallByName(obj, c.name, CallType.Get))) Then Exit Sub
            Next
            listOfAdditions.Add(obj)

        End If
    End Sub

    Public Sub remove(ByVal obj As Object)
        ' Queued only; the row is removed when synchronize runs.
        listOfRemovals.Add(obj)
    End Sub

    Public Sub remove(ByVal ParamArray conditions() As selectCondition)
        ' The conditions stay grouped as one array, so removals from separate calls stay separate.
        listOfRemoveConditions.Add(conditions)
    End Sub

    Public Sub update(ByVal columnNames() As String, ByVal newValues() As Object, ByVal ParamArray conditions() As selectCondition)
        ' newValues, columnNames and conditions are appended in step, keeping the three queues
        ' aligned by index.
        listOfNewUpdateValues.Add(newValues)
        listOfUpdateColumnNames.Add(columnNames)
        listOfUpdateConditions.Add(conditions)
    End Sub
End Class
