Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Transactions
Imports DAL.cryptoLib
''' <summary>
''' Marked Serializable, so instances can be copied by .NET serialization; the databaseSettings
''' value is part of the instance, so its type must also be serializable for that to succeed.
''' </summary>
<Serializable()> Public Class DALServer
	Inherits DAL

	''' <summary>
	''' Supplies the connection strings (for dbName and for master), the default DATABASE_NAME and
	''' the secret used for FILESTREAM chunks; every constructor sets it before any other member is
	''' used.
	''' </summary>
	Private Property databaseSettings As databaseSettings
	''' <summary>
	''' Database that every data method works against; getSqlConnection creates it on the server
	''' when it is missing. Each constructor replaces the empty default.
	''' </summary>
	Public Property dbName As String = ""

	Private Shared _command As DbCommand

	''' <summary>
	''' Reads settings with an empty directory path and takes the database name from those settings.
	''' </summary>
	Public Sub New()
		Me.databaseSettings = New databaseSettings("")
		dbName = Me.databaseSettings.DATABASE_NAME
	End Sub
	''' <summary>
	''' Keeps pDBname exactly as given, even when it is empty; unlike the two-argument constructor
	''' it does not fall back to DATABASE_NAME.
	''' </summary>
	Public Sub New(ByVal pDBname As String)
		dbName = pDBname
		Me.databaseSettings = New databaseSettings("")
	End Sub
	''' <summary>
	''' Recomputed on every read from the settings and the current dbName, so changing dbName after
	''' construction also changes the target of later calls.
	''' </summary>
	Public ReadOnly Property connectionString As String
		Get
			Return databaseSettings.connectionString(dbName)
		End Get
	End Property

	''' <summary>
	''' Reads settings from the given directory. dbName is checked only after databaseSettings is
	''' built because an empty pDBname falls back to the settings' DATABASE_NAME.
	''' </summary>
	Public Sub New(ByVal pDBname As String, ByVal connectionSettingsDirectoryPath As String)
		dbName = pDBname
		Me.databaseSettings = New databaseSettings(connectionSettingsDirectoryPath)
		If dbName = "" Then
			dbName = databaseSettings.DATABASE_NAME
		End If

	End Sub
	''' <summary>
	''' Private wrapper over getNewSqlCommandObject; every method in this class gets its command
	''' through it.
	''' </summary>
	Private Shared Function getSqlCommandObject(connection As DbConnection) As DbCommand
		Return getNewSqlCommandObject(connection)
	End Function
	''' <summary>
	''' Creates a SqlCommand with empty text on the given connection. CommandTimeout 0 removes the
	''' default 30-second limit, so the long batches built by insert, the shrink commands and the
	''' FILESTREAM queries are not cut off.
	''' </summary>
	Public Shared Function getNewSqlCommandObject(connection As DbConnection) As DbCommand
		Dim comando As New SqlCommand("", connection)
		comando.CommandTimeout = 0
		Return comando
	End Function
	''' <summary>
	''' Every data method starts here. It checks master for dbName and creates the database first
	''' when absent, then opens a new connection that the caller owns and must dispose, which each
	''' caller does with Using. When the existence check itself fails it returns False, so a create
	''' is attempted; a failed create is only logged, and the Open below then throws to the caller.
	''' </summary>
	Private Function getSqlConnection() As DbConnection
		If Not checkIfDatabaseExists(dbName) Then
			createDatabase(dbName)
		End If
		Dim val As New SqlConnection(databaseSettings.connectionString(dbName))
		val.Open()

		Return val

	End Function

	''' <summary>
	''' The value parameter is a String, so a caller's integer such as fileId is converted to text
	''' before it is set. The type argument is then written to the parameter's DbType.
	''' </summary>
	Private Sub addParameter(ByRef comando As DbCommand, ByVal name As String, ByVal value As String, ByVal type As SqlDbType)
		comando.Parameters.Add(New SqlClient.SqlParameter(name, value))
		comando.Parameters(name).DbType = type
	End Sub
	''' <summary>
	''' Opens a connection through dbName, but the batch targets two fixed database names written
	''' below, not dbName. For each one it shrinks the data to leave 10 percent free space, switches
	''' to SIMPLE recovery so the log file can be shrunk to 1 MB, and then sets FULL recovery back.
	''' On any failure it logs the error and returns False.
	''' </summary>
	Public Function shrinkDB() As Boolean
		Try

			Dim connection = getSqlConnection()

			Using connection
				Dim command As DbCommand = getSqlCommandObject(connection)

				Dim database As String = "solvirioDB"
				Dim databaseInternet As String = "solvirioInternetDB"

				' The log file is addressed by a logical name made of the database name followed
				' by _Log.
				command.CommandText = "DBCC SHRINKDATABASE (" & database & ", 10);" &
									  "USE " & database & ";" &
									  "ALTER DATABASE " & database & " SET RECOVERY SIMPLE;" &
									  "DBCC SHRINKFILE (" & database & "_Log, 1);" &
									  "ALTER DATABASE " & database & " SET RECOVERY FULL;"

				command.CommandText &= "DBCC SHRINKDATABASE (" & databaseInternet & ", 10);" &
										"USE " & databaseInternet & ";" &
										"ALTER DATABASE " & databaseInternet & " SET RECOVERY SIMPLE;" &
										"DBCC SHRINKFILE (" & databaseInternet & "_Log, 1);" &
										"ALTER DATABASE " & databaseInternet & " SET RECOVERY FULL;"


				' Both databases are handled in one batch. An error raised by any statement makes
				' ExecuteNonQuery throw, and the method then returns False.
				command.ExecuteNonQuery()

				Return True

			End Using
		Catch ex As Exception
			log.Anotacion(ex)
			Return False
		End Try
	End Function
	''' <summary>
	''' Connects to master, with 30 passed as the timeout argument, because the target database may
	''' not exist yet. The name is wrapped in brackets with any ] doubled, so a]b is sent as [a]]b].
	''' Failures are logged and swallowed, so callers learn of them only when a later Open on that
	''' database fails.
	''' </summary>
	Public Sub createDatabase(ByVal databasename As String)
		Try
			Dim connection As DbConnection = New SqlConnection(databaseSettings.masterConnectionString(30))
			connection.Open()

			Using connection

				Dim command As DbCommand = getSqlCommandObject(connection)
				command.CommandText = "CREATE DATABASE [" & databasename.Replace("]", "]]") & "]"
				command.ExecuteNonQuery()

			End Using
		Catch ex As Exception
			log.Anotacion(ex)
		End Try
	End Sub
	''' <summary>
	''' Looks the name up in master.sys.databases with single quotes doubled inside the N'' literal,
	''' so O'Neil is sent as N'O''Neil'. ExecuteScalar yields Nothing when no row matches, which
	''' gives False. Any error is logged and also reported as False, and getSqlConnection treats
	''' that as a missing database.
	''' </summary>
	Public Function checkIfDatabaseExists(ByVal databasename As String) As Boolean
		Try
			Dim connection As DbConnection = New SqlConnection(databaseSettings.masterConnectionString(30))
			connection.Open()
			Using connection

				Dim command As DbCommand = getSqlCommandObject(connection)
				command.CommandText = "SELECT name FROM master.sys.databases WHERE name = N'" & databasename.Replace("'", "''") & "'"
				Return command.ExecuteScalar() IsNot Nothing

			End Using
		Catch ex As Exception
			log.Anotacion(ex)
			Return False
		End Try
	End Function


	''' <summary>
	''' Looks for a user table (xtype 'u') in dbName, which getSqlConnection opens and creates if
	''' needed. The query returns 1 or 0, and an error is logged and returned as False.
	''' </summary>
	Public Function checkIfTableExists(ByVal tableName As String) As Boolean
		Try
			Dim connection As DbConnection = getSqlConnection()

			Using connection
				Dim command As DbCommand = getSqlCommandObject(connection)
				command.CommandText = "IF EXISTS (SELECT 1 FROM sysobjects WHERE xtype='u' AND name='" & tableName.Replace("'", "''") & "') select 1 else select 0"
				Return command.ExecuteScalar() = 1
			End Using
		Catch ex As Exception
			log.Anotacion(ex)
			Return False
		End Try
	End Function
	''' <summary>
	''' Builds the whole DDL as text in command.CommandText before running it. When columns is
	''' Nothing it creates a one-column table named tableName_serialized with no existence guard, so
	''' a second call fails and returns an unsuccessful result. Otherwise the CREATE is wrapped in
	''' IF NOT EXISTS on sys.objects, so calling it for an existing table succeeds and changes
	''' nothing.
	''' </summary>
	Public Overrides Function createTableIfNotExists(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties)) As DALOperationResult
		Dim command As DbCommand = Nothing
		Try

			Dim connection As DbConnection = getSqlConnection()
			command = getSqlCommandObject(connection)
			Using connection
				Dim needsFileStream As Boolean = False
				If columns Is Nothing Then
					command.CommandText &= "CREATE TABLE " & tableName & "_serialized (" & tableName & " varchar(MAX))"
				Else
					' The object-id lookup doubles single quotes because the name sits inside an
					' N'' literal; the CREATE TABLE below puts the name inside brackets instead.
					command.CommandText = "IF NOT EXISTS "
					command.CommandText &= "(SELECT * FROM sys.objects " &
											"WHERE object_id = OBJECT_ID(N'[dbo].[" & tableName.Replace("'", "''") & "]') AND type in (N'U'))" & vbCrLf
					command.CommandText &= "BEGIN" & vbCrLf

					command.CommandText &= "CREATE TABLE [" & tableName & "] (" & vbCrLf
					Dim primaryKeys As New List(Of String)
					' Each column adds its definition, then IDENTITY(1,1) when autoIncrement is
					' set, then a comma. A foreign key adds its own clause with cascade delete
					' after that comma. For columns id (int, primary key, autoIncrement) and name
					' (varchar) the text so far reads [id] int IDENTITY(1,1),[name] varchar(5000),
					For Each c In columns
						Select Case c.type
							Case dbTypes.varchar
								command.CommandText &= "[" & c.name & "] varchar(5000)"
							Case dbTypes.varcharMax
								command.CommandText &= "[" & c.name & "] varchar(MAX)"
							Case dbTypes.bool
								command.CommandText &= "[" & c.name & "] bit"
							Case dbTypes.int
								command.CommandText &= "[" & c.name & "] int"
							Case dbTypes.float
								command.CommandText &= "[" & c.name & "] float"
							Case dbTypes.serialized
								command.CommandText &= "[" & c.name & "] varchar(MAX)"
							' Dates are stored as bigint; the insert paths write them through
							' formatDateToUNIXtimestamp, and obtainListResults reads them back
							' with dateFromUNIXtimestamp.
							Case dbTypes.datetime
								command.CommandText &= "[" & c.name & "] bigint"
							Case dbTypes.long
								command.CommandText &= "[" & c.name & "] bigint"
							Case dbTypes.encrypted
								command.CommandText &= "[" & c.name & "] varchar(MAX)"
							' SQL Server requires a ROWGUIDCOL uniqueidentifier column in any
							' table that has a FILESTREAM column, so this type adds streamId next
							' to the VARBINARY(MAX) FILESTREAM column, which defaults to an empty
							' binary value. The flag makes the filegroup script below run before
							' the CREATE.
							Case dbTypes.streamBinayFile
								command.CommandText &= "streamId [uniqueidentifier] ROWGUIDCOL NOT NULL UNIQUE DEFAULT newid()," &
													   c.name & " VARBINARY(MAX) FILESTREAM DEFAULT 0x"
								needsFileStream = True

						End Select
						' Primary key columns are collected here and emitted as one composite key
						' after all the columns.
						If c.isPrimaryKey Then
							primaryKeys.Add(c.name)
						End If
						If c.autoIncrement Then
							command.CommandText &= " IDENTITY(1,1)"
						End If
						command.CommandText &= ","
						If c.isForeignKey Then
							command.CommandText &= "FOREIGN KEY (" & c.name & ") REFERENCES " & c.foreignKeyTable & "(" & c.foreignKeyField & ") ON DELETE CASCADE, "
						End If

					Next

					' Continuing the example with id as the only key, primary key(id, has its last
					' comma replaced by ), giving primary key(id), so that every part of the list
					' still ends in a comma.
					If primaryKeys.Count > 0 Then
						command.CommandText &= "primary key("
					End If
					For Each pKey In primaryKeys
						command.CommandText &= pKey & ","
					Next
					If primaryKeys.Count > 0 Then
						command.CommandText = command.CommandText.Substring(0, command.CommandText.Length - 1) & "),"

					End If


					' Drops the last character of the text built so far, which is the trailing
					' comma in the example, then closes the column list and the IF block, ending
					' in primary key(id)) and END.
					command.CommandText = command.CommandText.Substring(0, command.CommandText.Length - 1)
					command.CommandText &= ")" & vbCrLf
					command.CommandText &= "END"

					' The CREATE text is saved because the same command object runs the filegroup
					' script first and is then given this text back.
					Dim createTable = command.CommandText
					Dim fileStreamscript = ""
					' Sets filestream_access_level to 2, which allows both T-SQL and Win32
					' streaming access; SqlFileStream in SaveFileStream and readFileStream uses
					' the latter. The script then adds a FILESTREAM filegroup to dbName and a file
					' for it at a fixed path on drive C. Errors are swallowed, so a filegroup left
					' by an earlier table does not stop the CREATE, which fails on its own if the
					' filegroup is still missing.
					If needsFileStream Then
						fileStreamscript = "USE master;" & vbCrLf
						fileStreamscript &= "EXEC sp_configure filestream_access_level, 2; RECONFIGURE;"
						fileStreamscript &= "ALTER DATABASE " & dbName & " " & vbCrLf

						fileStreamscript &= "ADD FILEGROUP fsGroup CONTAINS FILESTREAM;" & vbCrLf

						fileStreamscript &= "USE " & dbName & ";" & vbCrLf
						fileStreamscript &= "ALTER DATABASE " & dbName & " " & vbCrLf
						fileStreamscript &= "ADD FILE (NAME = streamFile,"

						fileStreamscript &= "FILENAME = 'C:\CalneDex2_fileStream')" & vbCrLf

						fileStreamscript &= "TO FILEGROUP fsGroup;" & vbCrLf
						command.CommandText = fileStreamscript

						Try
							command.ExecuteNonQuery()
						Catch ex2 As Exception
						End Try
					End If
					command.CommandText = createTable
				End If


				command.ExecuteNonQuery()
			End Using
			Return New DALOperationResult(True)
		Catch ex As Exception
			' Logs the command text first to help diagnosis. The inner Try covers a failure that
			' happened before command was created, when command is still Nothing.
			Try
				log.Anotacion(command.CommandText)
			Catch ex2 As Exception

			End Try
			log.Anotacion(ex)
			Return New DALOperationResult(False, ex.Message, ex)

		End Try
	End Function
	''' <summary>
	''' Returns a new array with each single quote doubled, the same escaping that the string
	''' literals in this class apply inline; the input array is left as it was. A Nothing array
	''' throws in the For Each.
	''' </summary>
	Private Function escapeSingleQuote(ByVal strings() As String) As String()
		Dim res As New List(Of String)
		For Each s In strings
			s = s.Replace("'", "''")
			res.Add(s)
		Next
		Return res.ToArray
	End Function
	''' <summary>
	''' Builds one T-SQL batch in this order: a DELETE for each item in itemsToRemove matching all
	''' its columns, a DELETE for each array in removeconditions, an UPDATE for each array in
	''' updateConditions, then an INSERT for each item in itemsToAdd. The batch runs with a single
	''' ExecuteNonQuery. itemsToRemove and itemsToAdd are iterated without a Nothing check, so
	''' callers pass empty lists; a Nothing list throws inside the Try and comes back as a failed
	''' result.
	''' </summary>
	Public Overrides Function insert(ByVal tableName As String, ByVal itemsToAdd As List(Of Object), ByVal itemsToRemove As List(Of Object), ByVal itemsToUpdateNewValues As List(Of Object), ByVal itemsToUpdateColumnNames As List(Of Object), ByVal columns As List(Of sqlColumnProperties), ByVal updateConditions As List(Of selectCondition()), ByVal removeconditions As List(Of selectCondition())) As DALOperationResult

		' Every statement below uses this bracketed name, so tableName must be passed without
		' brackets.
		tableName = "[" & tableName & "]"
		Dim command As DbCommand = Nothing
		Try

			Dim connection As DbConnection = getSqlConnection()
			Using connection
				command = getSqlCommandObject(connection)
				command.CommandText = ""

				'REMOVE QUERY
				For Each itemToRemove In itemsToRemove
					' Each item becomes DELETE ... WHERE col1 = v1 AND col2 = v2 and so on, one
					' line per column, with values read through CallByName. Values are converted
					' the same way the write paths convert them (serialized, encrypted,
					' timestamp), so each comparison is made against the stored form. Columns of
					' any type not listed here add no condition.
					command.CommandText &= "DELETE FROM " & tableName & " WHERE "
					For Each col In columns
						Select Case col.type
							Case dbTypes.varchar
								command.CommandText &= col.name & " = '" & CallByName(itemToRemove, col.name, CallType.Get).ToString().Replace("'", "''") & "' AND" & vbCrLf
							Case dbTypes.varcharMax
								command.CommandText &= col.name & " = '" & CallByName(itemToRemove, col.name, CallType.Get).ToString().Replace("'", "''") & "' AND" & vbCrLf
							Case dbTypes.bool
								If CBool(CallByName(itemToRemove, col.name, CallType.Get)) Then
									command.CommandText &= col.name & " = 1 AND" & vbCrLf
								Else
									command.CommandText &= col.name & " = 0 AND" & vbCrLf
								End If
							Case dbTypes.int
								command.CommandText &= col.name & " = " & CallByName(itemToRemove, col.name, CallType.Get).ToString() & " AND" & vbCrLf
							Case dbTypes.float
								' Replacing the comma with a dot keeps the literal valid when the
								' current culture writes decimals with a comma, so 3,5 is sent as
								' 3.5.
								command.CommandText &= col.name & " = " & CallByName(itemToRemove, col.name, CallType.Get).ToString().Replace(",", ".") & " AND" & vbCrLf
							Case dbTypes.long
								command.CommandText &= col.name & " = " & CallByName(itemToRemove, col.name, CallType.Get).ToString() & " AND" & vbCrLf
							Case dbTypes.serialized
								command.CommandText &= col.name & " = '" & serializer.objectToString(CallByName(itemToRemove, col.name, CallType.Get)).Replace("'", "''") & "' AND" & vbCrLf
							Case dbTypes.datetime
								command.CommandText &= col.name & " = '" & formatDateToUNIXtimestamp(CDate(CallByName(itemToRemove, col.name, CallType.Get))).ToString() & "' AND" & vbCrLf
							' The value is serialized, encrypted and compared with the stored
							' text, so a row matches only when EncryptText gives the same output
							' each time for the same input.
							Case dbTypes.encrypted
								command.CommandText &= col.name & " = '" & Encrypt.EncryptText(serializer.objectToString(CallByName(itemToRemove, col.name, CallType.Get))).Replace("'", "''") & "' AND" & vbCrLf
						End Select
					Next
					'remove " AND " on last sentence mark
					command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf("AND")) & ";" & vbCrLf
				Next
				' Holds the connector of the last condition written. The trimming after each
				' condition list uses it to find that trailing connector and cut it.
				Dim andorString As String = "AND"

				If removeconditions IsNot Nothing AndAlso removeconditions.Count > 0 Then
					'For Each selectCondition in the list, we add a new query to remove
					'The idea is that when we remove an object we use as parameters, a set of columns of the object:
					'the id, the date or name, that can help to find the object in the database table without using all the properties
					For Each removecondition As selectCondition() In removeconditions
						' Each array produces one DELETE. Inside it, each condition writes its
						' name, operator and value and then its own connector, so the connector
						' after a condition joins it to the next one.
						command.CommandText &= "DELETE FROM " & tableName & " WHERE "
						For Each condition As selectCondition In removecondition
							Dim operatorString As String = "="
							' The LIKE operators add % to conditionString even when it is empty,
							' so a LIKE condition here always takes the string branch below.
							' beginsWith with Smith gives name LIKE'Smith%'.
							Select Case condition.operatorToUse
								Case selectCondition.operatorEnum.equals
									operatorString = "="
								Case selectCondition.operatorEnum.greaterThan
									operatorString = ">"
								Case selectCondition.operatorEnum.smallerThan
									operatorString = "<"
								Case selectCondition.operatorEnum.endsWith
									operatorString = " LIKE"
									condition.conditionString = "%" & condition.conditionString
								Case selectCondition.operatorEnum.beginsWith
									operatorString = " LIKE"
									condition.conditionString &= "%"
								Case selectCondition.operatorEnum.contains
									operatorString = " LIKE"
									condition.conditionString = "%" & condition.conditionString & "%"
							End Select
							If condition.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
								andorString = "AND"
							Else
								andorString = "OR"
							End If
							'Parentesis
							If condition.beginsParenthesis Then
								' beginsParenthesis opens a group after this condition's
								' connector, so the group encloses the conditions that follow;
								' endsParenthesis closes the group before the connector, ending it
								' with this condition. A (AND, opens) then B (OR, closes) then C
								' gives a='1' AND ( b='2' ) OR c='3'.
								andorString &= " ("
							End If
							If condition.endsParenthesis Then
								andorString = ") " & andorString
							End If
							'Static cast means that we won't be controling the sql injection
							'We would have to use @parameters instead
							If condition.conditionString <> "" Then

								' The first populated field is used, in this order: a non-empty
								' string, then an int, float or long that differs from its
								' MinValue, then a date that is not Nothing, then the serialized
								' and encrypted texts. MinValue therefore marks an unset number,
								' and a condition with nothing set writes nothing.
								command.CommandText &= condition.name & operatorString & "'" & condition.conditionString.Replace("'", "''") & "' " & andorString & " "
							ElseIf condition.conditionInt <> Integer.MinValue Then
								command.CommandText &= condition.name & operatorString & condition.conditionInt.ToString() & " " & andorString & " "
							ElseIf condition.conditionFloat <> Double.MinValue Then
								command.CommandText &= condition.name & operatorString & condition.conditionFloat.ToString() & " " & andorString & " "
							ElseIf condition.conditionLong <> Long.MinValue Then
								command.CommandText &= condition.name & operatorString & condition.conditionLong.ToString() & " " & andorString & " "
							ElseIf condition.conditionDate <> Nothing Then
								command.CommandText &= condition.name & operatorString & formatDateToUNIXtimestamp(condition.conditionDate).ToString() & " " & andorString & " "

							ElseIf condition.conditionSerielizedObject <> Nothing Then
								command.CommandText &= condition.name & operatorString & "'" & condition.conditionSerielizedObject.Replace("'", "''") & "' " & andorString & " "
							ElseIf condition.conditionEncryptedObject <> Nothing Then
								command.CommandText &= condition.name & operatorString & "'" & condition.conditionEncryptedObject.Replace("'", "''") & "' " & andorString & " "
							End If


						Next
						' Removes any parenthesis from the last connector so that LastIndexOf
						' finds the bare AND or OR at the end and cuts it. A closing parenthesis
						' before that connector is kept, so b='2' ) AND becomes b='2' ).
						andorString = andorString.Replace(") ", "").Replace(" (", "")
						command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" " & andorString & " ")) & ";"
					Next
				End If

				'UPDATE QUERY
				andorString = "AND"
				' The three update lists are parallel: entry i of updateConditions,
				' itemsToUpdateColumnNames and itemsToUpdateNewValues describe one UPDATE. They
				' need matching lengths, each names entry must convert to a String array, and each
				' values entry must convert to an Object array.
				If updateConditions IsNot Nothing AndAlso updateConditions.Count > 0 Then
					Dim currentConditionIndex = 0
					'For each collection of condition that an object has
					For Each updateCondition In updateConditions
						command.CommandText &= "UPDATE " & tableName & " SET "
						Dim columnsToUpdate As String() = itemsToUpdateColumnNames(currentConditionIndex)
						Dim valuesToUpdate As Object() = itemsToUpdateNewValues(currentConditionIndex)

						Dim currentValueIndex As Integer = 0
						'first loop, we insert the values that are going to replace the current ones in the database
						For Each colname In columnsToUpdate
							Dim col As sqlColumnProperties = Nothing
							For Each colprop In columns
								If colprop.name.ToLower() = colname.ToLower() Or "[" & colprop.name.ToLower() & "]" = colname.ToLower() Then
									col = colprop
									Exit For
								End If
							Next
							If col Is Nothing Then
								Exit For
							End If
							Try
								' Uses a bracketed copy so that column names which are keywords or
								' contain spaces still parse; the entry in columns is not changed.
								col = New sqlColumnProperties("[" & col.name & "]", col.type, col.isPrimaryKey)
								Select Case col.type
									Case dbTypes.varchar
										' Nothing becomes an empty string for text columns. For
										' int, long and float, a Nothing value fails on ToString
										' and raises a not-null error instead.
										If valuesToUpdate(currentValueIndex) Is Nothing Then
											valuesToUpdate(currentValueIndex) = ""
										End If
										command.CommandText &= col.name & " = '" & valuesToUpdate(currentValueIndex).ToString().Replace("'", "''") & "', " & vbCrLf
									Case dbTypes.varcharMax
										If valuesToUpdate(currentValueIndex) Is Nothing Then
											valuesToUpdate(currentValueIndex) = ""
										End If
										command.CommandText &= col.name & " = '" & valuesToUpdate(currentValueIndex).ToString().Replace("'", "''") & "', " & vbCrLf
									' CBool of Nothing is False, so a missing boolean is written
									' as 0.
									Case dbTypes.bool
										If CBool(valuesToUpdate(currentValueIndex)) Then
											command.CommandText &= col.name & " = 1," & vbCrLf
										Else
											command.CommandText &= col.name & " = 0," & vbCrLf
										End If
									Case dbTypes.int
										Try
											command.CommandText &= col.name & " = " & valuesToUpdate(currentValueIndex).ToString() & ", " & vbCrLf
										Catch ex As Exception
											Throw New Exception(col.name & " no puede ser nulo")
										End Try
									Case dbTypes.long
										Try
											command.CommandText &= col.name & " = " & valuesToUpdate(currentValueIndex).ToString() & ", " & vbCrLf
										Catch ex As Exception
											Throw New Exception(col.name & " no puede ser nulo")
										End Try

									Case dbTypes.float
										Try
											command.CommandText &= col.name & " = " & valuesToUpdate(currentValueIndex).ToString().Replace(",", ".") & ", " & vbCrLf
										Catch ex As Exception
											Throw New Exception(col.name & " no puede ser nulo")
										End Try

									Case dbTypes.serialized
										command.CommandText &= col.name & " = '" & serializer.objectToString(valuesToUpdate(currentValueIndex)).Replace("'", "''") & "', " & vbCrLf

									Case dbTypes.datetime
										If valuesToUpdate(currentValueIndex) Is Nothing Then
											Throw New Exception(col.name & " no puede ser nulo")
										End If
										command.CommandText &= col.name & " = '" & formatDateToUNIXtimestamp(CDate(valuesToUpdate(currentValueIndex))).ToString() & "', " & vbCrLf

									Case dbTypes.encrypted
										command.CommandText &= col.name & " = '" & Encrypt.EncryptText(serializer.objectToString(valuesToUpdate(currentValueIndex))).Replace("'", "''") & "', " & vbCrLf
								End Select

								currentValueIndex += 1
							Catch ex As Exception
								Throw New Exception("Error collectingUpdatedata")
							End Try
						Next

						'remove "," on last sentence mark
						command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & " WHERE "
						'second loop, we add the WHERE sentence in order to select what is going to be updated using the update variables
						For Each condition As selectCondition In updateCondition
							Dim operatorString As String = "="
							Select Case condition.operatorToUse
								Case selectCondition.operatorEnum.equals
									operatorString = "="
								Case selectCondition.operatorEnum.greaterThan
									operatorString = ">"
								Case selectCondition.operatorEnum.smallerThan
									operatorString = "<"
								Case selectCondition.operatorEnum.endsWith
									operatorString = " LIKE"
									condition.conditionString = "%" & condition.conditionString
								Case selectCondition.operatorEnum.beginsWith
									operatorString = " LIKE"
									condition.conditionString &= "%"
								Case selectCondition.operatorEnum.contains
									operatorString = " LIKE"
									condition.conditionString = "%" & condition.conditionString & "%"
							End Select
							If condition.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
								andorString = "AND"
							Else
								andorString = "OR"
							End If
							'Parentesis
							If condition.beginsParenthesis Then
								andorString &= " ("
							End If
							If condition.endsParenthesis Then
								andorString = ") " & andorString
							End If
							'Static cast means that we won't be controling the sql injection
							'We would have to use @parameters instead
							If condition.conditionString <> "" Then

								command.CommandText &= condition.name & operatorString & "'" & condition.conditionString.Replace("'", "''") & "' " & andorString & " "
							ElseIf condition.conditionInt <> Integer.MinValue Then
								command.CommandText &= condition.name & operatorString & condition.conditionInt.ToString() & " " & andorString & " "
							ElseIf condition.conditionFloat <> Double.MinValue Then
								command.CommandText &= condition.name & operatorString & condition.conditionFloat.ToString() & " " & andorString & " "
							ElseIf condition.conditionLong <> Long.MinValue Then
								command.CommandText &= condition.name & operatorString & condition.conditionLong.ToString() & " " & andorString & " "
							ElseIf condition.conditionDate <> Nothing Then
								command.CommandText &= condition.name & operatorString & "'" & formatDateToUNIXtimestamp(condition.conditionDate).ToString() & "' " & andorString & " "

							ElseIf condition.conditionSerielizedObject <> Nothing Then
								command.CommandText &= condition.name & operatorString & "'" & condition.conditionSerielizedObject.Replace("'", "''") & "' " & andorString & " "
							ElseIf condition.conditionEncryptedObject <> Nothing Then
								command.CommandText &= condition.name & operatorString & "'" & condition.conditionEncryptedObject.Replace("'", "''") & "' " & andorString & " "
							End If


						Next
						andorString = andorString.Replace(") ", "").Replace(" (", "")
						' Cuts the trailing connector, then moves on to the next set of names and
						' values.
						command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" " & andorString & " ")) & ";"
						currentConditionIndex += 1
					Next
				End If

				'INSERT QUERY
				For Each itemToAdd In itemsToAdd

					' The column list skips autoIncrement columns so that the server generates
					' them. The VALUES list below walks columns in the same order with the same
					' filter, which keeps names and values aligned. For columns id (autoIncrement)
					' and name this writes INSERT INTO [t]([name]) VALUES('x'). Consecutive
					' INSERTs are not separated, which T-SQL accepts.
					command.CommandText &= "INSERT INTO " & tableName & "("

					For Each colName As sqlColumnProperties In columns
						If colName.autoIncrement = False Then

							command.CommandText &= "[" & colName.name & "],"
						End If
					Next

					'remove "," on last sentence mark
					command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ") VALUES("

					For Each col In columns
						If col.autoIncrement = False Then
							Select Case col.type
								Case dbTypes.varchar
									Dim val As Object = CallByName(itemToAdd, col.name, CallType.Get)
									If val Is Nothing Then
										val = ""
									End If
									command.CommandText &= "'" & val.ToString().Replace("'", "''") & "'," & vbCrLf
								Case dbTypes.varcharMax
									Dim val As Object = CallByName(itemToAdd, col.name, CallType.Get)
									If val Is Nothing Then
										val = ""
									End If
									command.CommandText &= "'" & val.ToString().Replace("'", "''") & "'," & vbCrLf

								Case dbTypes.bool
									If CBool(CallByName(itemToAdd, col.name, CallType.Get)) Then
										command.CommandText &= "1," & vbCrLf
									Else
										command.CommandText &= "0," & vbCrLf
									End If
								Case dbTypes.int
									Dim val As Object = CallByName(itemToAdd, col.name, CallType.Get)
									command.CommandText &= val.ToString() & "," & vbCrLf
								' Float and long values are sent as quoted text with a dot as the
								' decimal separator, and SQL Server converts them to the column
								' type.
								Case dbTypes.float
									Dim val As Object = CallByName(itemToAdd, col.name, CallType.Get)
									command.CommandText &= "'" & val.ToString().Replace(",", ".") & "'," & vbCrLf
								Case dbTypes.long
									Dim val As Object = CallByName(itemToAdd, col.name, CallType.Get)
									command.CommandText &= "'" & val.ToString().Replace(",", ".") & "'," & vbCrLf
								Case dbTypes.serialized
									command.CommandText &= "'" & serializer.objectToString(CallByName(itemToAdd, col.name, CallType.Get)).ToString().Replace("'", "''") & "'," & vbCrLf
								Case dbTypes.datetime
									If CallByName(itemToAdd, col.name, CallType.Get) Is Nothing Then
										Throw New Exception(col.name & " no puede ser nulo")
									End If
									command.CommandText &= "'" & formatDateToUNIXtimestamp(CDate(CallByName(itemToAdd, col.name, CallType.Get))).ToString() & "'," & vbCrLf

								Case dbTypes.encrypted
									command.CommandText &= "'" & Encrypt.EncryptText(serializer.objectToString(CallByName(itemToAdd, col.name, CallType.Get))).Replace("'", "''") & "'," & vbCrLf
								' A column type with no case here stops the whole batch with an
								' error before anything is sent, so no statement in it runs.
								Case Else
									Throw New Exception("DB Type not found " & col.type)

							End Select
						End If
					Next
					'remove "," on last sentence mark
					command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ")"
				Next

				' Nothing reaches the server until this call, so an error while building any
				' statement leaves the database untouched.
				command.ExecuteNonQuery()
				Return New DALOperationResult(True)
			End Using
		Catch ex As Exception
			' Logs both the exception and the command text built so far.
			log.Anotacion(ex)
			If command IsNot Nothing Then log.Anotacion(command.CommandText)
			Return New DALOperationResult(False, ex.Message, ex)
		End Try
	End Function
	''' <summary>
	''' Runs any query text as given on dbName and loads the result into a DataTable. A failure is
	''' logged and returns an empty table, so callers see the same result for an error as for a
	''' query with no rows.
	''' </summary>
	Public Overrides Function rawSQL(ByVal query As String) As DataTable
		Try
			Dim connection As DbConnection = getSqlConnection()

			Using connection

				Dim command As DbCommand = getSqlCommandObject(connection)
				command.CommandText = query
				Dim reader As DbDataReader = command.ExecuteReader()

				Dim dt As New DataTable
				dt.Load(reader)
				Return dt

			End Using
		Catch ex As Exception
			log.Anotacion(ex)
			Return New DataTable
		End Try
	End Function

	''' <summary>
	''' Checks the server rather than dbName: it connects to master with the given timeout and runs
	''' Select 1, without creating any database. Nothing is caught, so a failure reaches the caller
	''' as an exception, which is how the result is reported.
	''' </summary>
	Public Overloads Overrides Sub testConnection(ByVal timeoutInSeconds As Integer)
		Dim connection As DbConnection = New SqlConnection(databaseSettings.masterConnectionString(timeoutInSeconds))
		connection.Open()
		Using connection
			Dim command As DbCommand = getSqlCommandObject(connection)
			command.CommandText = "Select 1"
			command.ExecuteScalar()
		End Using
	End Sub
	''' <summary>
	''' itemsToAdd holds one value per column in the order of columns, including slots for
	''' autoIncrement columns, which are skipped by advancing index. For columns id (autoIncrement),
	''' name (varchar) and active (bool) with values Nothing, a and True, it sends INSERT INTO
	''' [t]([name],[active]) VALUES('a',1). Errors return a failed result without being logged,
	''' unlike insert.
	''' </summary>
	Public Function insertSingleRow(ByVal tableName As String, ByVal itemsToAdd As List(Of Object), ByVal columns As List(Of sqlColumnProperties)) As DALOperationResult

		tableName = "[" & tableName & "]"

		Dim command As DbCommand = Nothing
		Try
			Dim connection As DbConnection = getSqlConnection()

			Using connection
				command = getSqlCommandObject(connection)
				command.CommandText = ""

				command.CommandText &= "INSERT INTO " & tableName & "("

				For Each col As sqlColumnProperties In columns
					If col.autoIncrement = False Then

						command.CommandText &= "[" & col.name & "],"
					End If
				Next

				'remove "," on last sentence mark
				command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ") VALUES("
				Dim index As Integer = 0
				For Each col As sqlColumnProperties In columns
					If col.autoIncrement Then index += 1 : Continue For
					Select Case col.type
						Case dbTypes.varchar
							' Values are converted implicitly to the column's type; a value that
							' cannot be converted throws, and the whole insert fails.
							Dim val As String = itemsToAdd(index)
							If val Is Nothing Then
								val = ""
							End If
							command.CommandText &= "'" & val.Replace("'", "''") & "'," & vbCrLf
						Case dbTypes.varcharMax
							Dim val As String = itemsToAdd(index)
							If val Is Nothing Then
								val = ""
							End If
							command.CommandText &= "'" & val.Replace("'", "''") & "'," & vbCrLf

						Case dbTypes.bool
							Dim val As Boolean = itemsToAdd(index)
							If val = Nothing Then
								val = False
							End If
							If val Then
								command.CommandText &= "1," & vbCrLf
							Else
								command.CommandText &= "0," & vbCrLf
							End If
						Case dbTypes.int
							' The conversion runs before the Nothing check, and converting Nothing
							' gives 0 without an error, so the check that follows is what turns a
							' missing number into an error.
							Dim val As Integer = itemsToAdd(index)
							If itemsToAdd(index) Is Nothing Then
								Throw New Exception("El valor de " & col.name & " no puede ser nulo")
							End If
							command.CommandText &= val.ToString() & "," & vbCrLf
						Case dbTypes.float
							Dim val As Double = itemsToAdd(index)
							If itemsToAdd(index) Is Nothing Then
								Throw New Exception("El valor de " & col.name & " no puede ser nulo")
							End If
							command.CommandText &= val.ToString().Replace(",", ".") & "," & vbCrLf
						Case dbTypes.long
							Dim val As Long = itemsToAdd(index)
							If itemsToAdd(index) Is Nothing Then
								Throw New Exception("El valor de " & col.name & " no puede ser nulo")
							End If
							command.CommandText &= val.ToString() & "," & vbCrLf
						' For serialized and encrypted columns, the SQL fragment comes from
						' columnValueParameter, which receives the command and the slot index
						' along with the value.
						Case dbTypes.serialized, dbTypes.encrypted
							command.CommandText &= columnValueParameter(command, index, itemsToAdd(index), col.type) & "," & vbCrLf
						Case dbTypes.datetime
							' A Nothing value converts to Date.MinValue, which is then written
							' through formatDateToUNIXtimestamp.
							Dim val As Date = itemsToAdd(index)
							command.CommandText &= "'" & formatDateToUNIXtimestamp(val).ToString() & "'," & vbCrLf
					End Select
					index += 1
				Next
				'remove "," on last sentence mark
				command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ")"

				command.ExecuteNonQuery()
				Return New DALOperationResult(True)
			End Using
		Catch ex As Exception
			Return New DALOperationResult(False, ex.Message, ex)
		End Try


	End Function


	''' <summary>
	''' obtainListResults appends the sort and limit text from topResults after the WHERE clause.
	''' </summary>
	Public Overloads Overrides Function getList(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal topResults As sortResultsCondition, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
		Return obtainListResults(tableName, columns, objectType, topResults, conditions)
	End Function
	''' <summary>
	''' Runs the same query with no sort or limit.
	''' </summary>
	Public Overloads Overrides Function getList(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
		Return obtainListResults(tableName, columns, objectType, Nothing, conditions)
	End Function
	''' <summary>
	''' Builds SELECT * FROM [tableName], adds a WHERE clause when there are conditions, appends
	''' topResults' SQL Server ordering text, and turns each row into a new objectType instance,
	''' which needs a public parameterless constructor for Activator.CreateInstance. Any failure is
	''' logged and returns an empty list, the same result as a query with no matches.
	''' </summary>
	Private Function obtainListResults(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal topResults As sortResultsCondition, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
		Try
			Dim objects As New List(Of Object)
			Using connection As DbConnection = getSqlConnection()
				Dim command As DbCommand = getSqlCommandObject(connection)
				command.CommandText = ""
				command.CommandText &= "SELECT * FROM [" & tableName & "] "

				If conditions.Length > 0 Then
					command.CommandText &= "WHERE "

					Dim andorString As String = "AND"
					For Each condition As selectCondition In conditions
						Dim operatorString As String = "="
						Select Case condition.operatorToUse
							Case selectCondition.operatorEnum.equals
								operatorString = "="
							Case selectCondition.operatorEnum.greaterThan
								operatorString = ">"
							Case selectCondition.operatorEnum.smallerThan
								operatorString = "<"
							' String patterns use Latin1_General_CI_AI, so matching ignores case
							' and accents and contains with cafe also finds café. An int value is
							' turned into a pattern and conditionInt is reset to MinValue so that
							' the string branch below writes it: beginsWith with 12 gives col LIKE
							' '12%'.
							Case selectCondition.operatorEnum.beginsWith
								If condition.conditionString <> "" Then
									operatorString = " COLLATE Latin1_General_CI_AI LIKE "
									condition.conditionString &= "%"
								ElseIf condition.conditionInt <> Integer.MinValue Then
									operatorString = " LIKE "
									condition.conditionString = condition.conditionInt.ToString() & "%"
									condition.conditionInt = Integer.MinValue
								End If

							Case selectCondition.operatorEnum.endsWith
								If condition.conditionString <> "" Then
									operatorString = " COLLATE Latin1_General_CI_AI LIKE "
									condition.conditionString = "%" & condition.conditionString
								ElseIf condition.conditionInt <> Integer.MinValue Then
									operatorString = " LIKE "
									condition.conditionString = "%" & condition.conditionInt.ToString()
									condition.conditionInt = Integer.MinValue
								End If
							Case selectCondition.operatorEnum.contains
								If condition.conditionString <> "" Then
									operatorString = " COLLATE Latin1_General_CI_AI LIKE "
									condition.conditionString = "%" & condition.conditionString & "%"
								ElseIf condition.conditionInt <> Integer.MinValue Then
									operatorString = " LIKE "
									condition.conditionString = "%" & condition.conditionInt.ToString() & "%"
									condition.conditionInt = Integer.MinValue
								End If
						End Select
						If condition.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
							andorString = "AND"
						Else
							andorString = "OR"
						End If
						'Parentesis
						If condition.beginsParenthesis Then
							andorString &= " ("
						End If
						If condition.endsParenthesis Then
							andorString = ") " & andorString
						End If
						'Static cast means that we won't be controling the sql injection
						'We would have to use @parameters instead
						If condition.conditionString <> "" Then

							command.CommandText &= condition.name & operatorString & "'" & condition.conditionString.Replace("'", "''") & "' " & andorString & " "
						ElseIf condition.conditionInt <> Integer.MinValue Then
							command.CommandText &= condition.name & operatorString & condition.conditionInt.ToString() & " " & andorString & " "
						ElseIf condition.conditionFloat <> Double.MinValue Then
							command.CommandText &= condition.name & operatorString & condition.conditionFloat.ToString() & " " & andorString & " "
						ElseIf condition.conditionLong <> Long.MinValue Then
							command.CommandText &= condition.name & operatorString & condition.conditionLong.ToString() & " " & andorString & " "
						ElseIf condition.conditionDate <> Nothing Then
							command.CommandText &= condition.name & operatorString & " " & formatDateToUNIXtimestamp(condition.conditionDate).ToString() & " " & andorString & " "
						ElseIf condition.conditionSerielizedObject <> Nothing Then
							command.CommandText &= condition.name & operatorString & "'" & condition.conditionSerielizedObject.Replace("'", "''") & "' " & andorString & " "
						ElseIf condition.conditionEncryptedObject <> Nothing Then
							command.CommandText &= condition.name & operatorString & "'" & condition.conditionEncryptedObject.Replace("'", "''") & "' " & andorString & " "
						End If

					Next
					' Cuts the trailing connector written after the last condition.
					command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" " & andorString & " "))
				End If

				Dim topResultsString As String = ""
				If topResults IsNot Nothing Then

					' The ordering and limit text comes from topResults in the SQL Server dialect
					' and goes after the WHERE clause.
					topResultsString = topResults.orderString(sortResultsCondition.dbTypeEnum.SQLServer)
					command.CommandText &= " " & topResultsString
				End If


				Dim reader As DbDataReader = command.ExecuteReader

				' Each listed column is read from the row by name and written to the property of
				' the same name on the new object.
				Do While (reader.Read())
					Dim obj As Object = Activator.CreateInstance(objectType)
					For Each c As sqlColumnProperties In columns
						Select Case c.type
							Case dbTypes.serialized
								' NULL and empty text both set the property to an empty string;
								' any other text is deserialized.
								If Not IsDBNull(reader(c.name)) Then
									If Not reader(c.name) = "" Then
										Try
											CallByName(obj, c.name, CallType.Set, serializer.stringToObject(CStr(reader(c.name))))
										Catch ex As Exception
										End Try
									Else
										Try
											CallByName(obj, c.name, CallType.Set, "")
										Catch ex As Exception
										End Try
									End If

								Else
									Try
										CallByName(obj, c.name, CallType.Set, "")
									Catch ex As Exception
									End Try
								End If
							Case dbTypes.encrypted
								' Whether the value is empty is decided by comparing the
								' serialized form of the stored text with the serialized form of
								' an empty string. Non-empty text is decrypted and then
								' deserialized, the reverse of the write path.
								If Not serializer.objectToString(reader(c.name).ToString).Equals(serializer.objectToString("")) Then
									Try
										CallByName(obj, c.name, CallType.Set, (serializer.stringToObject(Encrypt.DecryptText(CStr(reader(c.name))))))
									Catch ex As Exception
									End Try
								Else
									Try
										CallByName(obj, c.name, CallType.Set, "")
									Catch ex As Exception
									End Try
								End If
							Case dbTypes.datetime
								' Each property set sits in its own Try with an empty Catch, so a
								' value that cannot be converted, or a property that does not
								' exist, leaves that property at its default and the row is still
								' added.
								Try
									CallByName(obj, c.name, CallType.Set, dateFromUNIXtimestamp(reader(c.name)))
								Catch ex As Exception
								End Try
							Case Else
								Try
									CallByName(obj, c.name, CallType.Set, reader(c.name))
								Catch ex As Exception
								End Try
						End Select
					Next
					objects.Add(obj)
				Loop
				Return objects
			End Using
		Catch ex As Exception
			log.Anotacion(ex)
			Return New List(Of Object)
		End Try

	End Function


	''' <summary>
	''' Runs SELECT count(*) on the bracketed table name, and the Integer result is widened to Long.
	''' There is no Catch, so a missing table or a connection failure reaches the caller as an
	''' exception.
	''' </summary>
	Public Overrides Function count(ByVal tablename As String) As Long
		Using connection As DbConnection = getSqlConnection()
			Dim command As DbCommand = getSqlCommandObject(connection)
			command.CommandText &= "SELECT count(*) FROM [" & tablename & "] "
			count = command.ExecuteScalar()
		End Using
	End Function
	''' <summary>
	''' Returns a new Guid as 32 hex digits without hyphens.
	''' </summary>
	Private Function GenerateToken() As String
		Return Guid.NewGuid().ToString("N")
	End Function
	''' <summary>
	''' Runs inside a TransactionScope because GET_FILESTREAM_TRANSACTION_CONTEXT returns a context
	''' only within a transaction, and the SqlFileStream write needs that context; connections
	''' opened inside the scope take part in its transaction by default. It inserts a FileDepot row
	''' for fileId and the file's SHA-256, reads back the path and context, streams the encrypted
	''' file, and commits only when the stored length for that SHA is above zero. Otherwise the
	''' scope ends without Complete, so the row is rolled back, and the method throws with the file
	''' name.
	''' </summary>
	Public Sub fileDepotInsertIntoFileBinaries(ByVal filePathInServer As String, ByVal fileId As Integer)
		Dim result As Boolean

		Using scope As New TransactionScope()
			Dim connection As DbConnection = getSqlConnection()
			Dim streamPath As String
			Dim txn As Byte()
			Dim sha As String = sha256.GetFileSha(filePathInServer)

			'START A NEW TRANSACTION
			Try

				Using connection
					Dim command As DbCommand = getSqlCommandObject(connection)

					'CReate a record that represents an Image

					command.CommandText &= "INSERT INTO FileDepot (fileId,SHA) values (@fileId,@sha);" & "SELECT fileStream.PathName(), GET_FILESTREAM_TRANSACTION_CONTEXT(),SHA " & "FROM FileDepot WHERE SHA=@sha AND fileId=@fileId;"
					addParameter(command, "@fileId", fileId, SqlDbType.Int)
					addParameter(command, "@sha", sha, SqlDbType.VarChar)

					Using r As SqlDataReader = command.ExecuteReader()

						'Get the path to the FILESTREAM data and the transaction context
						'that are needed to stream the data from the server.
						'These variables can be passed to functions like SqlFiles_CreateFile
						'and GetFileData to move information between the server
						'and a file.
						r.Read()
						streamPath = r.GetSqlString(0).Value
						txn = r.GetSqlBinary(1).Value
						r.Close()
					End Using
				End Using
				' Runs while the scope is still open, using the path and context read above.
				result = SaveFileStream(filePathInServer, streamPath, txn)
			Catch ex As Exception
				log.Anotacion(ex)
				result = False
			End Try
			' Checked even after an error; a length of zero means nothing was stored, so the
			' transaction is left uncommitted.
			If getFileLenghtInBytes(sha) > 0 Then
				scope.Complete()
			Else
				result = False
			End If
		End Using
		If Not result Then
			Throw New Exception("No se ha podido insertar " & Path.GetFileName(filePathInServer))
		End If
	End Sub
	''' <summary>
	''' Reads the image file and stores it as base64 text in thumbnail_small_base64 on the FileDepot
	''' rows with that SHA, passing both values as parameters. Errors are not caught and reach the
	''' caller.
	''' </summary>
	Public Sub fileDepotInsertThumbnailSmall(ByVal filePathInServer As String, ByVal sha As String)
		Dim connection As DbConnection = getSqlConnection()
		Using connection
			Dim thumbnailString As String = Convert.ToBase64String(File.ReadAllBytes(filePathInServer))
			Dim command As DbCommand = getSqlCommandObject(connection)
			command.CommandText &= "UPDATE fileDepot SET thumbnail_small_base64 = @thumbnail_small WHERE sha=@sha;"
			addParameter(command, "@sha", sha, SqlDbType.VarChar)
			addParameter(command, "@thumbnail_small", thumbnailString, SqlDbType.VarChar)
			command.ExecuteNonQuery()
		End Using

	End Sub
	Public Function fileDepotGetThumbnailSmallInBase64(ByVal sha() As String) As List(Of String())
		Dim connection As DbConnection = getSqlConnection()
		Using connection
			Dim counter As Integer = 0
			Dim command As DbCommand = getSqlCommandObject(connection)
			command.CommandText &= "SELECT DISTINCT thumbnail_small_base64,SHA FROM FileDepot WHERE "
			For Each m In sha
				command.CommandText &= "sha=@sha" & counter.ToString() & " OR "
				addParameter(command, "@sha" & counter.ToString(), m, SqlDbType.VarChar)
				counter += 1
			Next
			command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" OR "))
			Dim reader = command.ExecuteReader
			Dim result As New List(Of String())
			While reader.Read
				Dim thumb = reader("thumbnail_small_base64")
				Dim id = reader("SHA")
				If Not IsDBNull(thumb) Then
					result.Add({thumb, id})
				End If

			End While
			Return result
		End Using
	End Function

	''' <summary>
	''' Works like fileDepotInsertThumbnailSmall for thumbnail_big_base64, except that the base64
	''' text goes into the SQL as a literal, which works because base64 uses only letters, digits,
	''' +, / and =. Any error is swallowed, so the caller gets no sign of failure.
	''' </summary>
	Public Sub fileDepotInsertThumbnailBig(ByVal filePathInServer As String, ByVal sha As String)
		Try
			Dim connection As DbConnection = getSqlConnection()
			Using connection
				Dim thumbnailString As String = Convert.ToBase64String(File.ReadAllBytes(filePathInServer))
				Dim command As DbCommand = getSqlCommandObject(connection)
				command.CommandText &= "UPDATE fileDepot SET thumbnail_big_base64 = '" & thumbnailString & "' WHERE sha=@sha;"
				addParameter(command, "@sha", sha, SqlDbType.VarChar)
				command.ExecuteNonQuery()
			End Using
		Catch ex As Exception

		End Try

	End Sub
	''' <summary>
	''' Mirrors fileDepotGetThumbnailSmallInBase64 for the big thumbnail, with the same rule that at
	''' least one SHA must be given.
	''' </summary>
	Public Function fileDepotGetThumbnailBigInBase64(ByVal sha() As String) As List(Of String())
		Dim connection As DbConnection = getSqlConnection()
		Using connection
			Dim counter As Integer = 0
			Dim command As DbCommand = getSqlCommandObject(connection)
			command.CommandText &= "SELECT DISTINCT thumbnail_big_base64,SHA FROM FileDepot WHERE "
			For Each m In sha
				command.CommandText &= "sha=@sha" & counter.ToString() & " OR "
				addParameter(command, "@sha" & counter.ToString(), m, SqlDbType.VarChar)
				counter += 1
			Next
			command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" OR "))
			Dim reader = command.ExecuteReader
			Dim result As New List(Of String())
			While reader.Read
				Dim thumb = reader("thumbnail_big_base64")
				Dim id = reader("SHA")
				If Not IsDBNull(thumb) Then
					result.Add({thumb, id})
				End If
			End While
			Return result
		End Using
	End Function
	'Save the file in to FILESTREAM Storage as a blob
	'Using SqlTypes.SqlFileStream
	Private Function SaveFileStream(ByVal clientPath As String, ByVal serverPath As String, ByVal serverTxn As Byte()) As Boolean
		Try

			Dim bytes As Integer = 0
			Dim blobSize As Integer = 0
			Dim cipher As New Crypto()
			' readFileStream takes the secret from the same settings, so both directions use the
			' same value.
			Dim secret As String = databaseSettings.secret

			Using fs As FileStream = New FileStream(clientPath, FileMode.Open, FileAccess.Read)
				Using sfs As SqlTypes.SqlFileStream = New SqlTypes.SqlFileStream(serverPath, serverTxn, FileAccess.Write)
					Dim buffer As Byte() = New Byte(524287) {}
					Dim fsCount As Integer
					Do
						fsCount = fs.Read(buffer, 0, buffer.Length)
						blobSize = blobSize + fsCount

						If fsCount > 0 Then
							'Discard buffer contents if they were not entirely filled
							'This will only happen at the EndOfStream
							If fsCount < 524288 Then Array.Resize(buffer, fsCount)
							Try
								Dim encryptedContents As Byte() = cipher.EncryptBytes(buffer, secret)
								bytes = bytes + encryptedContents.Length
								sfs.Write(encryptedContents, 0, encryptedContents.Length)
								' Each encrypted chunk is flushed before the next read, and the
								' plaintext buffer is cleared after use.
								sfs.Flush()
								Array.Clear(buffer, 0, buffer.Length)
							Catch ex As Exception
								' A chunk that is not stored fails the whole file.
								Throw
							End Try
						End If
					Loop While fsCount > 0
				End Using
			End Using
			Return True
		Catch ex As Exception
			log.Anotacion(ex)
			Return False
		End Try

	End Function
	''' <summary>
	''' Deletes the FileDepot rows for fileId, and their FILESTREAM values go with them. Returns the
	''' number of affected rows; no return type is declared, so the count comes back as Object.
	''' </summary>
	Public Function fileDepotRemoveFileStream(ByVal fileId As Integer)

		Dim connection As DbConnection = getSqlConnection()
		Using connection
			Dim command As DbCommand = getSqlCommandObject(connection)

			command.CommandText &= "DELETE FROM FileDepot WHERE fileId=@fileId "

			addParameter(command, "@fileId", fileId, SqlDbType.Int)

			Return command.ExecuteNonQuery()
		End Using

	End Function
	''' <summary>
	''' Looks up the FILESTREAM path and transaction context for the SHA inside a TransactionScope,
	''' then passes them to readFileStream to decrypt into stream. When response is given, it is
	''' flushed after each chunk so the client receives data while the file is still being read.
	''' Errors are logged and not rethrown, and the scope is completed only after the whole file has
	''' been read.
	''' </summary>
	Public Sub fileDepotStreamFileBinary(ByVal fileSha As String, ByRef stream As Stream, Optional ByRef response As System.Web.HttpResponse = Nothing)

		Using scope As New TransactionScope()
			Dim connection As DbConnection = getSqlConnection()
			Dim streamPath As String
			Dim txn As Byte()

			'START A NEW TRANSACTION
			Try

				Using connection
					Dim command As DbCommand = getSqlCommandObject(connection)

					command.CommandText &= "SELECT fileStream.PathName(), GET_FILESTREAM_TRANSACTION_CONTEXT() FROM fileDepot WHERE SHA=@sha;"

					addParameter(command, "@sha", fileSha, SqlDbType.VarChar)

					Using reader As SqlDataReader = command.ExecuteReader()
						reader.Read()
						' FieldCount is the number of result columns. When no row matches the SHA,
						' Read has already returned False, so GetSqlString below throws and the
						' Catch logs it.
						If reader.FieldCount = 0 Then
							Return
						End If

						streamPath = reader.GetSqlString(0).Value
						txn = reader.GetSqlBinary(1).Value
						reader.Close()
					End Using

				End Using
				readFileStream(stream, streamPath, txn, response)
				scope.Complete()
			Catch ex As Exception
				log.Anotacion(ex)
			End Try

		End Using
	End Sub
	''' <summary>
	''' Reads the stored blob in pieces of 524320 bytes, 32 more than the plaintext chunks
	''' SaveFileStream encrypts, and decrypts each read on its own. Reads therefore line up with the
	''' stored pieces only when every full encrypted chunk is exactly that size. targetStream is
	''' disposed by the Using block, so the caller's stream is closed when this returns.
	''' </summary>
	Private Sub readFileStream(ByRef targetStream As Stream, ByVal serverPath As String, ByVal serverTxn As Byte(), Optional ByRef response As System.Web.HttpResponse = Nothing)
		Dim cipher As New Crypto()
		Dim secret As String = databaseSettings.secret
		Dim bytes As Integer = 0
		Dim blobSize As Integer = 0
		Using sfs As SqlTypes.SqlFileStream = New SqlTypes.SqlFileStream(serverPath, serverTxn, FileAccess.Read)

			Using targetStream

				Dim buffer As Byte() = New Byte(524319) {}
				Dim fsCount As Integer

				Do

					fsCount = sfs.Read(buffer, 0, buffer.Length)

					If fsCount > 0 Then
						bytes = bytes + fsCount

						'Discard buffer contents if they were not entirely filled
						'This will only happen at the EndOfStream
						If fsCount < 524320 Then Array.Resize(buffer, fsCount)
						Dim decryptedContents As Byte() = cipher.DecryptBytes(buffer, secret)
						blobSize = blobSize + decryptedContents.Length
						targetStream.Write(decryptedContents, 0, decryptedContents.Length)
						' Flushes the server stream after each chunk, and the HTTP response when
						' one was passed, so output is sent on as it is decrypted.
						sfs.Flush()

						If Not response Is Nothing Then
							response.Flush()
						End If

						Array.Clear(buffer, 0, buffer.Length)
					End If
				Loop While fsCount > 0
				sfs.Close()
			End Using
			targetStream.Close()
		End Using

	End Sub
	''' <summary>
	''' DATALENGTH of the FILESTREAM column is the size stored on the server, which is the encrypted
	''' size rather than the original file size. The scalar is returned as text, and
	''' fileDepotInsertIntoFileBinaries compares it numerically.
	''' </summary>
	Private Function getFileLenghtInBytes(ByVal sha As String) As String
		Dim connection As DbConnection = getSqlConnection()
		Using connection
			Dim command As DbCommand = getSqlCommandObject(connection)
			command.CommandText &= "SELECT DATALENGTH(fileStream) FROM fileDepot WHERE sha=@sha;"

			addParameter(command, "@sha", sha, SqlDbType.VarChar)
			Return command.ExecuteScalar()
		End Using
	End Function
End Class
