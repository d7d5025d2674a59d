' Defines the abstract data-access contract that each database backend implements, and a factory
' that picks the backend. defaultConnection reads the database type from the settings in a
' configuration folder and returns the matching subclass. The base class also converts between
' dates and Unix timestamps, and builds command parameters for serialized, encrypted and float
' column values. sqlColumnProperties describes the columns passed to getList, insert and
' createTableIfNotExists, and DALOperationResult reports the outcome of writes.
Imports System.Collections.Generic

''' <summary>
''' Responsible for all database communication
''' </summary>
Public MustInherit Class DAL

#Region "Operations"

    ''Standard Methods
    Public MustOverride Function count(ByVal tablename As String) As Long
    ''' <summary>
    ''' This overload adds a topResults argument; the other overload takes the same parameters
    ''' without it.
    ''' </summary>
    Public MustOverride Function getList(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal topResults As sortResultsCondition, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
    Public MustOverride Function getList(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
    Public MustOverride Function insert(ByVal tableName As String, ByVal itemsToAdd As List(Of Object), ByVal itemsToRemove As List(Of Object), ByVal itemsToUpdateNewValues As List(Of Object), ByVal itemsToUpdateColumnNames As List(Of Object), ByVal columns As List(Of sqlColumnProperties), ByVal updateConditions As List(Of selectCondition()), ByVal removeconditions As List(Of selectCondition())) As DALOperationResult

    ''Non standard database methods
    Public MustOverride Function createTableIfNotExists(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties)) As DALOperationResult
    Public MustOverride Function rawSQL(ByVal query As String) As DataTable
    Public MustOverride Sub testConnection(ByVal timeoutInSeconds As Integer)


    ''' <summary>
    ''' Loads the settings from databaseConfigurationFolderPath and selects a subclass by their
    ''' DATABASE_TYPE. The SQLite backend receives no databaseName. Any other type falls back to
    ''' DALServer with an empty database name.
    ''' </summary>
    Public Shared Function defaultConnection(ByVal databaseName As String, ByVal databaseConfigurationFolderPath As String) As DAL
        Dim databaseProperties As New databaseSettings(databaseConfigurationFolderPath)
        Select Case databaseProperties.DATABASE_TYPE
            Case databaseSettings.SQLType.SQLite
                Return New DALite(databaseConfigurationFolderPath)
            Case databaseSettings.SQLType.SQLServer
                Return New DALServer(databaseName, databaseConfigurationFolderPath)
            Case databaseSettings.SQLType.Azure
                Return New DALAzure(databaseName, databaseConfigurationFolderPath)
            Case Else
                Return New DALServer("", databaseConfigurationFolderPath)
        End Select

    End Function

    Private Function boolToInt(ByVal value As Boolean) As Integer
        If value Then Return 1 Else Return 0
    End Function


    ''' <summary>
    ''' The default Date value, which is 0001-01-01 midnight, returns 0. Any other date is measured
    ''' in seconds from 1970-01-01 00:00:00 with no time-zone conversion, so 1970-01-02 00:00:00
    ''' gives 86400 and dates before 1970 give negative values. Math.Round brings fractional seconds
    ''' to whole seconds before the result is converted to Long.
    ''' </summary>
    Public Function formatDateToUNIXtimestamp(pdate As Date) As Long
        If pdate = Nothing Then Return 0

        Dim origin As New DateTime(1970, 1, 1, 0, 0, 0)
        Dim diff As TimeSpan = pdate.Subtract(origin)
        Return Math.Round(diff.TotalSeconds)
    End Function

    ''' <summary>
    ''' Performs the inverse of formatDateToUNIXtimestamp, so 86400 gives 1970-01-02 00:00:00. A
    ''' timestamp of 0 gives 1970-01-01 rather than the default Date.
    ''' </summary>
    Public Function dateFromUNIXtimestamp(ByVal UNIXtimestamp As Long) As Date
        Dim origin As New DateTime(1970, 1, 1, 0, 0, 0)
        Return origin.AddSeconds(UNIXtimestamp)
    End Function

    ''' <summary>
    ''' Adds the value of a serialized, encrypted or float column to command as a parameter, stored
    ''' as insert stores such a column, and returns the parameter's name for the SQL text.
    ''' </summary>
    Protected Shared Function columnValueParameter(ByVal command As Data.Common.DbCommand, ByVal index As Integer, ByVal value As Object, ByVal type As dbTypes) As String
        Dim parameter As Data.Common.DbParameter = command.CreateParameter()
        ' The name comes from index, so index 3 gives "@value3". A command that holds several
        ' values needs a distinct index for each one.
        parameter.ParameterName = "@value" & index
        ' Float values pass through unchanged. Every other type is first serialized to a string.
        parameter.Value = If(type = dbTypes.float, value, serializer.objectToString(value))
        ' Encryption runs on the serialized string, so reading the value back means decrypting
        ' first and then deserializing.
        If type = dbTypes.encrypted Then parameter.Value = Encrypt.EncryptText(parameter.Value)
        command.Parameters.Add(parameter)
        Return parameter.ParameterName
    End Function

#End Region

End Class

#Region "objects"

''' <summary>
''' Column properties used for creating or updating a table
''' </summary>
Public Class sqlColumnProperties
    Public Property name As String
    Public Property type As dbTypes
    ''' <summary>
    ''' This property has no declared type, so it holds an Object.
    ''' </summary>
    Public Property isPrimaryKey
    ''' <summary>
    ''' Every column whose isPrimaryKey converts to True is treated as auto-increment.
    ''' </summary>
    Public ReadOnly Property autoIncrement As Boolean
        Get
            Return CBool(isPrimaryKey)
        End Get
    End Property
    Public Property isForeignKey As Boolean
    Public Property foreignKeyTable As String
    Public Property foreignKeyField As String


    ''' <summary>
    ''' This overload marks the column as not a foreign key and leaves foreignKeyTable and
    ''' foreignKeyField as Nothing.
    ''' </summary>
    Public Sub New(ByVal itemName As String, itemType As dbTypes, ByVal itemisPrimaryKey As Boolean)
        Me.name = itemName
        Me.type = itemType
        Me.isPrimaryKey = itemisPrimaryKey
        Me.isForeignKey = False
    End Sub

    Public Sub New(ByVal itemName As String, itemType As dbTypes, ByVal itemisPrimaryKey As Boolean, ByVal itemIsForeignKey As Boolean, ByVal itemForeignKeyTable As String, ByVal itemForeignKeyField As String)
        Me.name = itemName
        Me.type = itemType
        Me.isPrimaryKey = itemisPrimaryKey
        Me.isForeignKey = itemIsForeignKey
        Me.foreignKeyTable = itemForeignKeyTable
        Me.foreignKeyField = itemForeignKeyField
    End Sub

End Class

''' <summary>
''' Object returned after a sql operation is performed
''' </summary>
Public Class DALOperationResult
    Public ReadOnly Property success As Boolean
    Public ReadOnly Property errorMessage As String
    Public ReadOnly Property exceptionObject As [Exception]

    ''' <summary>
    ''' When only pSuccess is given, errorMessage is an empty string and exceptionObject is Nothing.
    ''' </summary>
    Public Sub New(ByVal pSuccess As Boolean, Optional ByVal pErrorMessage As String = "", Optional pException As [Exception] = Nothing)
        success = pSuccess
        errorMessage = pErrorMessage
        exceptionObject = pException
    End Sub

End Class

#End Region
