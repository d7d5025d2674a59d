Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Web
Imports DAL.cryptoLib
Imports System.Data.SqlTypes
Imports System.Transactions
Imports System.IO

''' <summary>
''' Data-access layer over SQL Server that builds SQL text from column descriptions. It creates the
''' database and tables on demand, batches deletes, updates and inserts, and maps query rows back
''' onto objects through reflection. It also stores file contents in a FILESTREAM column of the
''' FileDepot table, encrypted in fixed-size chunks. Every public operation opens its own connection
''' through getSqlConnection and disposes it before returning, so an instance holds no open
''' connection between calls.
''' </summary>
<Serializable()> Public Class DALAzure
    Inherits DAL

    Private Shared _command As DbCommand
    ''' <summary>
    ''' Supplies the master and per-database connection strings and the secret used to encrypt
    ''' FileDepot contents. Every constructor sets it before any connection is opened.
    ''' </summary>
    Dim _databaseSettings As databaseSettings
    Private Property databaseSettings As databaseSettings
        Get
            Return _databaseSettings
        End Get
        Set(value As databaseSettings)
            _databaseSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the database every operation targets. getSqlConnection creates it on first use if
    ''' the server does not list it.
    ''' </summary>
    Private _dbName As String = ""

    Property dbName As String
        Get
            Return _dbName
        End Get
        Set(value As String)
            _dbName = value
        End Set
    End Property
    ''' <summary>
    ''' Takes both the settings and the database name from a databaseSettings built with an empty
    ''' directory path.
    ''' </summary>
    Sub New()
        MyBase.New()
        Me.databaseSettings = New databaseSettings("")
        dbName = Me.databaseSettings.DATABASE_NAME
    End Sub

    ''' <summary>
    ''' Targets the given database and reads settings from a databaseSettings built with an empty
    ''' directory path.
    ''' </summary>
    Sub New(ByVal pDBname As String)
        MyBase.New()
        dbName = pDBname
        Me.databaseSettings = New databaseSettings("")
    End Sub

    ''' <summary>
    ''' Targets the given database and reads settings from the given directory.
    ''' </summary>
    Sub New(ByVal pDBname As String, ByVal connectionSettingsDirectoryPath As String)
        MyBase.New()
        dbName = pDBname
        Me.databaseSettings = New databaseSettings(connectionSettingsDirectoryPath)
    End Sub


    ''' <summary>
    ''' Single place where this class makes command objects, so all its commands share the same
    ''' timeout rule.
    ''' </summary>
    Private Shared Function getSqlCommandObject(ByVal connection As DbConnection) As DbCommand
        Return getNewSqlCommandObject(connection)
    End Function

    ''' <summary>
    ''' A CommandTimeout of 0 lets a command wait without limit instead of failing after the default
    ''' 30 seconds. Long FILESTREAM inserts and schema changes can therefore run to completion.
    ''' </summary>
    Shared Function getNewSqlCommandObject(connection As DbConnection) As DbCommand
        Return New SqlCommand("", connection) With {
            .CommandTimeout = 0
        }
    End Function

    ''' <summary>
    ''' Each call first checks master for the database and creates it if it is missing, then returns
    ''' an already open connection to it. The caller owns that connection and must dispose it, which
    ''' every caller here does with Using.
    ''' </summary>
    Private Function getSqlConnection() As DbConnection
        If checkIfDatabaseExists(dbName) = False Then createDatabase(dbName)
        Dim x As New SqlConnection(Me.databaseSettings.connectionString(dbName))
        x.Open()
        Return x
    End Function

    ''' <summary>
    ''' The value always travels as a string. Integer arguments such as fileId are converted
    ''' implicitly at the call site before being bound.
    ''' </summary>
    Private Sub addParameter(ByRef comando As DbCommand, ByVal name As String, ByVal value As String, ByVal type As SqlDbType)
        comando.Parameters.Add(New SqlClient.SqlParameter(name, value))
        comando.Parameters(name).DbType = type
    End Sub

    ''' <summary>
    ''' Creates the database on the Basic service objective through a master connection. Errors are
    ''' logged and swallowed, so a failed creation only shows up when the next connection to the
    ''' database fails to open.
    ''' </summary>
    Sub createDatabase(databasename As String)
        Try
            Dim connection As DbConnection
            connection = New SqlConnection(Me.databaseSettings.masterConnectionString())
            connection.Open()
            Using connection
                Dim cmd As DbCommand = getSqlCommandObject(connection)
                ' Doubling ] keeps the whole name inside the bracket quotes; for example, a]b
                ' becomes [a]]b].
                cmd.CommandText = "CREATE DATABASE [" + Replace(databasename, "]", "]]") + "] (SERVICE_OBJECTIVE = 'basic')"
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            log.Anotacion(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when master lists a database with exactly this name. Any failure,
    ''' including an unreachable server, is logged and reported as False, which makes
    ''' getSqlConnection try to create the database.
    ''' </summary>
    Function checkIfDatabaseExists(databasename As String) As Boolean

        Try
            Dim connection As DbConnection
            connection = New SqlConnection(Me.databaseSettings.masterConnectionString())
            connection.Open()
            Using connection
                Dim cmd As DbCommand = getSqlCommandObject(connection)
                ' Doubling single quotes keeps the name inside the N'' literal. ExecuteScalar
                ' yields Nothing when no row matches.
                cmd.CommandText = "SELECT name FROM master.sys.databases WHERE name = N'" + Replace(databasename, "'", "''") + "'"
                Return cmd.ExecuteScalar IsNot Nothing
            End Using
        Catch ex As Exception
            log.Anotacion(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks for a user table (xtype 'u') with this name. The query always returns one row holding
    ''' 1 or 0, and any error is logged and reported as False.
    ''' </summary>
    Overloads Function checkIfTableExists(ByVal tableName As String) As Boolean
        Try
            Dim connection As DbConnection = getSqlConnection()

            Using connection
                Dim cmd As DbCommand = getSqlCommandObject(connection)

                cmd.CommandText = "IF EXISTS (SELECT 1 FROM sysobjects WHERE xtype='u' AND name='" + Replace(tableName, "'", "''") + "') select 1 else select 0"
                Return cmd.ExecuteScalar = 1

            End Using
        Catch ex As Exception
            log.Anotacion(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Builds one guarded CREATE TABLE statement from the column list and runs it. When a
    ''' FILESTREAM column is present, it first runs the server and database setup that column needs.
    ''' Success and failure both come back as a DALOperationResult rather than an exception.
    ''' </summary>
    Overrides Function createTableIfNotExists(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties)) As DALOperationResult
        Try
            Dim connection As DbConnection = getSqlConnection()

            Using connection
                Dim needsFileStream As Boolean = False
                Dim cmd As DbCommand = getSqlCommandObject(connection)

                ' With no column list, the table is named tableName_serialized and has one
                ' varchar(MAX) column named after the table. This statement has no existence
                ' check, so a second call fails and returns a failed result.
                If columns Is Nothing Then
                    cmd.CommandText += "CREATE TABLE " & tableName & "_serialized (" & tableName & " varchar(MAX))"
                Else
                    ' The IF NOT EXISTS ... BEGIN ... END wrapper makes the call do nothing when a
                    ' dbo user table with that name already exists.
                    cmd.CommandText = "IF NOT EXISTS "

                    cmd.CommandText += "(SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[" & tableName.Replace("'", "''") & "]') AND type in (N'U'))" & vbNewLine
                    cmd.CommandText += "BEGIN" & vbNewLine

                    cmd.CommandText += "CREATE TABLE [" & tableName & "] (" & vbNewLine
                    Dim primaryKeys As New List(Of String)
                    For Each column As sqlColumnProperties In columns
                        Select Case column.type
                            Case dbTypes.varchar
                                cmd.CommandText += "[" & column.name & "] varchar(5000)"
                            Case dbTypes.varcharMax
                                cmd.CommandText += "[" & column.name & "] varchar(MAX)"
                            Case dbTypes.bool
                                cmd.CommandText += "[" & column.name & "] bit"
                            Case dbTypes.int
                                cmd.CommandText += "[" & column.name & "] int"
                            Case dbTypes.long
                                cmd.CommandText += "[" & column.name & "] bigint"
                            Case dbTypes.serialized
                                cmd.CommandText += "[" & column.name & "] varchar(MAX)"
                            ' Dates are stored as int because every write path converts them with
                            ' formatDateToUNIXtimestamp and obtainListResults converts them back
                            ' with dateFromUNIXtimestamp.
                            Case dbTypes.datetime
                                cmd.CommandText += "[" & column.name & "] int"
                            Case dbTypes.encrypted
                                cmd.CommandText += "[" & column.name & "] varchar(MAX)"
                            Case dbTypes.streamBinayFile
                                ' FILESTREAM needs a unique, non-null ROWGUIDCOL column, so this
                                ' case writes an extra streamId column before the binary column.
                                ' The binary column defaults to an empty value.
                                cmd.CommandText += "streamId [uniqueidentifier] ROWGUIDCOL NOT NULL UNIQUE DEFAULT newid()," & _
                                                            column.name & " VARBINARY(MAX) FILESTREAM DEFAULT 0x"
                                needsFileStream = True
                        End Select

                        ' Primary-key names are collected here and written after all columns as
                        ' one composite primary key clause.
                        If column.isPrimaryKey Then
                            primaryKeys.Add(column.name)
                        End If
                        If column.autoIncrement Then
                            cmd.CommandText += " IDENTITY(1,1)"
                        End If
                        ' Every column and every foreign key constraint ends with a comma; the
                        ' trailing one is cut after the loop.
                        cmd.CommandText += ","
                        If column.isForeignKey Then
                            cmd.CommandText += "FOREIGN KEY (" & column.name & ") REFERENCES " & column.foreignKeyTable & "(" & column.foreignKeyField & ") ON DELETE CASCADE, "
                        End If

                    Next
                    ' Example: columns id (int, key) and name (varchar) give "[id] int,[name]
                    ' varchar(5000),primary key(id,". The next line turns the key list's last
                    ' comma into "),".
                    If primaryKeys.Count > 0 Then cmd.CommandText += "primary key("
                    For Each key In primaryKeys
                        cmd.CommandText += key & ","
                    Next

                    If primaryKeys.Count > 0 Then cmd.CommandText = cmd.CommandText.Substring(0, cmd.CommandText.Length - 1) & "),"
                    ' Removes the single comma that now ends the text, whether it came from the
                    ' last column or the key clause, before the closing parenthesis is added.
                    cmd.CommandText = cmd.CommandText.Substring(0, cmd.CommandText.Length - 1)
                    cmd.CommandText += ")" & vbNewLine
                    cmd.CommandText += "END"

                    ' Saved because the command text is about to be replaced by the FILESTREAM
                    ' setup batch and must be restored before the final ExecuteNonQuery.
                    Dim createTable As String = cmd.CommandText
                    Dim fileStreamCommands As String = ""
                    'COMANDOS PARA CREAR FILESTREAM
                    If needsFileStream Then
                        ' Enables FILESTREAM access at server level, then adds a FILESTREAM
                        ' filegroup and file to this database. Errors are ignored so that setup
                        ' already done by an earlier call does not stop the table creation.
                        fileStreamCommands = "USE master;" & vbNewLine
                        fileStreamCommands += "EXEC sp_configure filestream_access_level, 2; RECONFIGURE;"
                        fileStreamCommands += "ALTER DATABASE " & dbName & " " & vbNewLine
                        fileStreamCommands += "ADD FILEGROUP fsGroup CONTAINS FILESTREAM;" & vbNewLine
                        fileStreamCommands += "USE " & dbName & ";" & vbNewLine
                        fileStreamCommands += "ALTER DATABASE " & dbName & " " & vbNewLine
                        fileStreamCommands += "ADD FILE (NAME = streamFile,"
                        fileStreamCommands += "FILENAME = 'C:\CalneDex2_fileStream')" & vbNewLine
                        fileStreamCommands += "TO FILEGROUP fsGroup;" & vbNewLine
                        cmd.CommandText = fileStreamCommands
                        Try
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                        End Try
                    End If
                    cmd.CommandText = createTable

                End If
                ' Runs either the serialized-table statement or the guarded CREATE TABLE restored
                ' just above.
                cmd.ExecuteNonQuery()
            End Using
            Return New DALOperationResult(True, "", Nothing)
        Catch ex As Exception
            log.Anotacion(ex)
            Return New DALOperationResult(False, ex.Message, ex)
        End Try

    End Function

    Private Function escapeSingleQuote(strings() As String) As String()
        Dim result As New List(Of String)

        For Each s As String In strings
            s = s.Replace("'", "''")
            result.Add(s)
        Next

        Return result.ToArray
    End Function

    ''' <summary>
    ''' Builds one batch that holds, in this order, deletes of exact items, conditional deletes,
    ''' updates and inserts, and sends it with a single ExecuteNonQuery. itemsToRemove and
    ''' itemsToAdd must not be Nothing; the condition lists may be. Failures are logged together
    ''' with the batch text and returned as a failed result.
    ''' </summary>
    Public Overrides Function insert(ByVal tableName As String, ByVal itemsToAdd As List(Of Object),
                                     ByVal itemsToRemove As List(Of Object), ByVal itemsToUpdateNewValues As List(Of Object), ByVal itemsToUpdateColumnNames As List(Of Object), ByVal columns As List(Of sqlColumnProperties),
                                     ByVal updateConditions As List(Of selectCondition()),
                                     ByVal removeconditions As List(Of selectCondition())) As DALOperationResult
        ' Bracketed once here so every statement in the batch uses the quoted name.
        tableName = "[" & tableName & "]"
        Dim command As DbCommand = Nothing
        Try
            Dim connection As DbConnection = getSqlConnection()
            Using connection
                command = getSqlCommandObject(connection)
                command.CommandText = ""
                'REMOVE
                For Each item In itemsToRemove
                    ' Each removed item becomes its own DELETE. Its WHERE clause matches every
                    ' column in columns against the item's property of the same name, read through
                    ' CallByName.
                    command.CommandText += "DELETE FROM " & tableName & " WHERE "

                    For Each column As sqlColumnProperties In columns
                        Select Case column.type
                            Case dbTypes.varchar
                                command.CommandText += column.name & " = '" & CallByName(item, column.name, CallType.Get).ToString.Replace("'", "''") & "' AND" & vbCrLf
                            Case dbTypes.varcharMax
                                command.CommandText += column.name & " = '" & CallByName(item, column.name, CallType.Get).ToString.Replace("'", "''") & "' AND" & vbCrLf
                            Case dbTypes.bool
                                If CallByName(item, column.name, CallType.Get) Then
                                    command.CommandText += column.name & " = 1 AND" & vbCrLf
                                Else
                                    command.CommandText += column.name & " = 0 AND" & vbCrLf
                                End If
                            Case dbTypes.int
                                command.CommandText += column.name & " = " & CallByName(item, column.name, CallType.Get).ToString & " AND" & vbCrLf
                            Case dbTypes.long
                                command.CommandText += column.name & " = " & CallByName(item, column.name, CallType.Get).ToString & " AND" & vbCrLf
                            Case dbTypes.serialized
                                ' Serialized values are compared as serialized text, so the stored
                                ' text must equal what objectToString produces now.
                                command.CommandText += column.name & " = '" & Replace(serializer.objectToString(CallByName(item, column.name, CallType.Get)), "'", "''") & "' AND" & vbCrLf
                            Case dbTypes.datetime
                                ' Dates match on their UNIX timestamp, the same form
                                ' createTableIfNotExists stores in an int column.
                                command.CommandText += column.name & " = '" & formatDateToUNIXtimestamp(CDate(CallByName(item, column.name, CallType.Get))).ToString & "' AND" & vbCrLf
                            Case dbTypes.encrypted
                                ' Matching on the re-encrypted value finds the row only when
                                ' EncryptText returns the same text for the same input.
                                command.CommandText += column.name & " = '" & Replace(Encrypt.EncryptText(serializer.objectToString(CallByName(item, column.name, CallType.Get))), "'", "''") & "' AND" & vbCrLf
                        End Select
                    Next
                    ' Cuts the last "AND" and everything after it, then closes the statement. For
                    ' example, "id = 5 AND\r\nname = 'x' AND\r\n" becomes "id = 5 AND\r\nname =
                    ' 'x' ;".
                    command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf("AND")) & ";" & vbCrLf

                Next
                Dim logicCondition As String = "AND"
                ' Each array in removeconditions becomes one DELETE whose WHERE clause joins that
                ' array's conditions in order.
                If removeconditions IsNot Nothing AndAlso removeconditions.Count > 0 Then 'Borrado condicional
                    For Each condition As selectCondition() In removeconditions

                        command.CommandText += "DELETE FROM " & tableName & " WHERE "
                        For Each cond As selectCondition In condition
                            ' equals, greaterThan and smallerThan map to plain comparison
                            ' operators. The three pattern operators become LIKE and add %
                            ' wildcards to conditionString; for example, contains with "ab"
                            ' becomes LIKE '%ab%'.
                            Dim operatorToUseString As String = "="
                            Select Case cond.operatorToUse
                                Case selectCondition.operatorEnum.equals
                                    operatorToUseString = "="
                                Case selectCondition.operatorEnum.greaterThan
                                    operatorToUseString = ">"
                                Case selectCondition.operatorEnum.smallerThan
                                    operatorToUseString = "<"
                                Case selectCondition.operatorEnum.endsWith
                                    operatorToUseString = " LIKE"
                                    cond.conditionString = "%" & cond.conditionString
                                Case selectCondition.operatorEnum.beginsWith
                                    operatorToUseString = " LIKE"
                                    cond.conditionString += "%"
                                Case selectCondition.operatorEnum.contains
                                    operatorToUseString = " LIKE"
                                    cond.conditionString = "%" & cond.conditionString & "%"
                            End Select

                            ' The joiner written after a condition comes from that condition's own
                            ' ANDorOR flag. So the first condition's flag decides how it links to
                            ' the second.
                            If cond.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
                                logicCondition = "AND"
                            Else
                                logicCondition = "OR"
                            End If

                            ' Parenthesis flags decorate the joiner. beginsParenthesis writes "AND
                            ' (" after this condition, opening a group for the conditions that
                            ' follow. endsParenthesis writes ") AND", closing the group after this
                            ' condition's value.
                            If cond.beginsParenthesis Then logicCondition = logicCondition & " ("
                            If cond.endsParenthesis Then logicCondition = ") " & logicCondition
                            ' Exactly one value kind is written: the first one set, checked in
                            ' this order. The order is a non-empty conditionString, a conditionInt
                            ' other than Int32.MinValue, a conditionDate other than its default,
                            ' then the serialized object and the encrypted object. A condition
                            ' with none of these set adds nothing.
                            If cond.conditionString <> "" Then
                                command.CommandText += cond.name & operatorToUseString & "'" & cond.conditionString.Replace("'", "''") & "' " & logicCondition & " "
                            ElseIf cond.conditionInt <> Int32.MinValue Then
                                command.CommandText += cond.name & operatorToUseString & cond.conditionInt.ToString & " " & logicCondition & " "
                            ElseIf cond.conditionDate <> Nothing Then
                                command.CommandText += cond.name & operatorToUseString & "'" & formatDateToUNIXtimestamp(cond.conditionDate).ToString & "' " & logicCondition & " "
                            ElseIf cond.conditionSerielizedObject <> Nothing Then
                                command.CommandText += cond.name & operatorToUseString & "'" & Replace(cond.conditionSerielizedObject, "'", "''") & "' " & logicCondition & " "
                            ElseIf cond.conditionEncryptedObject <> Nothing Then
                                command.CommandText += cond.name & operatorToUseString & "'" & Replace(cond.conditionEncryptedObject, "'", "''") & "' " & logicCondition & " "
                            End If
                        Next
                        ' Strips the parenthesis decoration so the trailing joiner can be found.
                        ' For example, a last condition ending in ") AND " is cut at " AND ",
                        ' which keeps its closing parenthesis and drops only the dangling AND.
                        logicCondition = logicCondition.Replace(") ", "").Replace(" (", "")
                        command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" " & logicCondition & " ")) & ";"

                    Next
                End If

                ' Reset so the update conditions start from the same default as the removal
                ' conditions.
                logicCondition = "AND"
                'UPDATE
                If updateConditions IsNot Nothing AndAlso updateConditions.Count > 0 Then

                    ' index pairs the n-th update condition array with the n-th arrays in
                    ' itemsToUpdateColumnNames and itemsToUpdateNewValues, so all three lists must
                    ' be in the same order.
                    Dim index As Integer = 0

                    For Each updateCondition() As selectCondition In updateConditions
                        command.CommandText += "UPDATE " & tableName & " SET "
                        Dim arrayOfTheUpdate() As String = itemsToUpdateColumnNames(index)
                        Dim arrayOfTheNewValues() As Object = itemsToUpdateNewValues(index)

                        ' count walks the new values in step with the column names and advances
                        ' only for names that were found.
                        Dim count As Integer = 0
                        For Each columnName In arrayOfTheUpdate
                            Dim columnFound As sqlColumnProperties = Nothing
                            For Each column As sqlColumnProperties In columns
                                ' Column names are matched case-insensitively against the declared
                                ' columns to learn which type to format the value with.
                                If column.name.ToLower = columnName.ToLower Then
                                    columnFound = column
                                    Exit For
                                End If
                            Next
                            ' An unknown name ends the SET list at that point, so that pair and
                            ' every later pair in the same update are left out.
                            If columnFound Is Nothing Then Exit For

                            Try
                                ' Rebuilt with a bracketed name so the SET clause quotes it. Only
                                ' the name, type and key flag are carried over.
                                columnFound = New sqlColumnProperties("[" & columnFound.name & "]", columnFound.type, columnFound.isPrimaryKey)
                                Select Case columnFound.type
                                    Case dbTypes.varchar
                                        command.CommandText += columnFound.name & " = '" & arrayOfTheNewValues(count).ToString.Replace("'", "''") & "', " & vbCrLf
                                    Case dbTypes.varcharMax
                                        command.CommandText += columnFound.name & " = '" & arrayOfTheNewValues(count).ToString.Replace("'", "''") & "', " & vbCrLf
                                    Case dbTypes.bool
                                        If CBool(arrayOfTheNewValues(count)) Then
                                            command.CommandText += columnFound.name & " = 1," & vbCrLf
                                        Else
                                            command.CommandText += columnFound.name & " = 0," & vbCrLf
                                        End If
                                    Case dbTypes.int
                                        command.CommandText += columnFound.name & " = " & arrayOfTheNewValues(count).ToString & ", " & vbCrLf
                                    Case dbTypes.long
                                        command.CommandText += columnFound.name & " = " & arrayOfTheNewValues(count).ToString & ", " & vbCrLf
                                    Case dbTypes.serialized
                                        command.CommandText += columnFound.name & " = '" & Replace(serializer.objectToString(arrayOfTheNewValues(count)), "'", "''") & "', " & vbCrLf
                                    Case dbTypes.datetime
                                        command.CommandText += columnFound.name & " = '" & formatDateToUNIXtimestamp(CDate(arrayOfTheNewValues(count))).ToString & "', " & vbCrLf
                                    Case dbTypes.encrypted
                                        command.CommandText += columnFound.name & " = '" & Replace(Encrypt.EncryptText(serializer.objectToString(arrayOfTheNewValues(count))), "'", "''") & "', " & vbCrLf
                                End Select
                                count += 1
                            Catch ex As Exception
                                ' Any failure while formatting the value becomes this fixed
                                ' message, such as an index past the end of the new-values array
                                ' or a failed conversion. The outer handler then returns that
                                ' message in the failed result.
                                Throw New Exception("Error collectingUpdatedata")
                            End Try

                        Next

                        ' Cuts the comma and line break after the last assignment and starts the
                        ' WHERE clause. For example, "[a] = 'x', \r\n[b] = 1,\r\n" becomes "[a] =
                        ' 'x', \r\n[b] = 1 WHERE ".
                        command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & " WHERE "
                        ' These conditions follow the same operator, joiner, parenthesis and value
                        ' rules as the conditional deletes above.
                        For Each cond As selectCondition In updateCondition
                            Dim operatorToUseString As String = "="
                            Select Case cond.operatorToUse
                                Case selectCondition.operatorEnum.equals
                                    operatorToUseString = "="
                                Case selectCondition.operatorEnum.greaterThan
                                    operatorToUseString = ">"
                                Case selectCondition.operatorEnum.smallerThan
                                    operatorToUseString = "<"
                                Case selectCondition.operatorEnum.endsWith
                                    operatorToUseString = " LIKE"
                                    cond.conditionString = "%" & cond.conditionString
                                Case selectCondition.operatorEnum.beginsWith
                                    operatorToUseString = " LIKE"
                                    cond.conditionString += "%"
                                Case selectCondition.operatorEnum.contains
                                    operatorToUseString = " LIKE"
                                    cond.conditionString = "%" & cond.conditionString & "%"
                            End Select

                            If cond.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
                                logicCondition = "AND"
                            Else
                                logicCondition = "OR"
                            End If

                            If cond.beginsParenthesis Then logicCondition = logicCondition & " ("
                            If cond.endsParenthesis Then logicCondition = ") " & logicCondition
                            If cond.conditionString <> "" Then
                                command.CommandText += cond.name & operatorToUseString & "'" & cond.conditionString.Replace("'", "''") & "' " & logicCondition & " "
                            ElseIf cond.conditionInt <> Int32.MinValue Then
                                command.CommandText += cond.name & operatorToUseString & cond.conditionInt.ToString & " " & logicCondition & " "
                            ElseIf cond.conditionDate <> Nothing Then
                                command.CommandText += cond.name & operatorToUseString & "'" & formatDateToUNIXtimestamp(cond.conditionDate).ToString & "' " & logicCondition & " "
                            ElseIf cond.conditionSerielizedObject <> Nothing Then
                                command.CommandText += cond.name & operatorToUseString & "'" & Replace(cond.conditionSerielizedObject, "'", "''") & "' " & logicCondition & " "
                            ElseIf cond.conditionEncryptedObject <> Nothing Then
                                command.CommandText += cond.name & operatorToUseString & "'" & Replace(cond.conditionEncryptedObject, "'", "''") & "' " & logicCondition & " "
                            End If
                        Next
                        logicCondition = logicCondition.Replace(") ", "").Replace(" (", "")
                        command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" " & logicCondition & " ")) & ";"
                        index += 1
                    Next
                End If

                'INSERT
                For Each item In itemsToAdd

                    ' Autoincrement columns are left out of both the column list and the value
                    ' list, so the database generates their values.
                    command.CommandText += "INSERT INTO " & tableName & "("
                    For Each column As sqlColumnProperties In columns
                        If column.autoIncrement = False Then command.CommandText += "[" & column.name & "],"
                    Next
                    command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ") VALUES("
                    For Each column As sqlColumnProperties In columns
                        If column.autoIncrement = False Then
                            Select Case column.type
                                Case dbTypes.varchar
                                    ' Values are read from the item's properties with CallByName
                                    ' and written as literals. Text has its single quotes doubled,
                                    ' booleans become 1 or 0, and numbers are written in their
                                    ' ToString form.
                                    command.CommandText += "'" & CallByName(item, column.name, CallType.Get).ToString.Replace("'", "''") & "'," & vbCrLf
                                Case dbTypes.varcharMax
                                    command.CommandText += "'" & CallByName(item, column.name, CallType.Get).ToString.Replace("'", "''") & "'," & vbCrLf
                                Case dbTypes.bool
                                    If CallByName(item, column.name, CallType.Get) Then
                                        command.CommandText += "1," & vbCrLf
                                    Else
                                        command.CommandText += "0," & vbCrLf
                                    End If
                                Case dbTypes.int
                                    command.CommandText += CallByName(item, column.name, CallType.Get).ToString & "," & vbCrLf
                                Case dbTypes.long
                                    command.CommandText += CallByName(item, column.name, CallType.Get).ToString & "," & vbCrLf
                                Case dbTypes.serialized
                                    command.CommandText += "'" & Replace(serializer.objectToString(CallByName(item, column.name, CallType.Get)).ToString, "'", "''") & "'," & vbCrLf
                                Case dbTypes.datetime
                                    command.CommandText += "'" & formatDateToUNIXtimestamp(CDate(CallByName(item, column.name, CallType.Get))).ToString & "'," & vbCrLf
                                Case dbTypes.encrypted
                                    command.CommandText += "'" & Replace(Encrypt.EncryptText(serializer.objectToString(CallByName(item, column.name, CallType.Get))), "'", "''") & "'," & vbCrLf
                            End Select
                        End If
                    Next
                    ' Replaces the last comma with the closing parenthesis. No separator follows,
                    ' so the next statement in the batch is appended directly after it.
                    command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ")"

                Next
                ' All statements collected above run here as one batch. Nothing is executed before
                ' this point, so a formatting failure earlier sends no statement at all.
                command.ExecuteNonQuery()
                Return New DALOperationResult(True, "", Nothing)
            End Using
        Catch ex As Exception
            log.Anotacion(ex)
            ' Logging the batch text after the exception shows exactly which SQL failed.
            If command IsNot Nothing Then log.Anotacion(command.CommandText)
            Return New DALOperationResult(False, ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Opening the connection through getSqlConnection also creates the database if it is missing.
    ''' Errors, including timeouts, propagate to the caller.
    ''' </summary>
    Public Overrides Sub testConnection(ByVal timeoutInSeconds As Integer)
        Dim connection As DbConnection = getSqlConnection()
        Using connection
            Dim cmd As DbCommand = getSqlCommandObject(connection)

            cmd.CommandText = "Select 1"
            cmd.ExecuteScalar()

        End Using
    End Sub


    ''' <summary>
    ''' Runs the caller's SQL text unchanged and loads the reader's result into a DataTable. Any
    ''' error is logged and an empty table is returned, so an empty table does not by itself mean
    ''' the query matched nothing.
    ''' </summary>
    Public Overrides Function rawSQL(query As String) As DataTable

        Try
            Dim connection As DbConnection = getSqlConnection()
            Using connection
                Dim cmd As DbCommand = getSqlCommandObject(connection)

                cmd.CommandText = query
                Dim sqlDataReader As DbDataReader = cmd.ExecuteReader()
                Dim table As New DataTable
                table.Load(sqlDataReader)

                Return table

            End Using
        Catch ex As Exception
            log.Anotacion(ex)
            Return New DataTable
        End Try


    End Function

    ''' <summary>
    ''' Inserts one row whose values come by position from itemsToAdd, which holds one slot per
    ''' entry in columns, autoincrement columns included. Errors are returned as a failed result
    ''' without being logged.
    ''' </summary>
    Public Function insertSingleRow(ByVal tableName As String,
                                    ByVal itemsToAdd As List(Of Object),
                                    ByVal columns As List(Of sqlColumnProperties)) As DALOperationResult
        tableName = "[" & tableName & "]"
        Dim command As DbCommand = Nothing
        Try
            Dim connection As DbConnection = getSqlConnection()
            Using connection
                command = getSqlCommandObject(connection)
                command.CommandText = ""

                Dim count As Integer
                'INSERT

                command.CommandText += "INSERT INTO " & tableName & "("
                For Each column As sqlColumnProperties In columns
                    If column.autoIncrement = False Then command.CommandText += "[" & column.name & "],"
                Next
                command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ") VALUES("
                count = 0
                For Each column As sqlColumnProperties In columns
                    ' An autoincrement column still uses up its slot, which keeps the values
                    ' aligned. For example, columns id (auto), name and age with items {Nothing,
                    ' "a", 3} write 'a' from slot 1 and 3 from slot 2.
                    If column.autoIncrement Then count += 1 : Continue For
                    Select Case column.type
                        Case dbTypes.varchar
                            ' Assigning to typed locals converts each slot to the column's type
                            ' before formatting. A slot that cannot convert raises an error and
                            ' fails the insert.
                            Dim val As String = itemsToAdd.Item(count)
                            command.CommandText += "'" & Replace(val, "'", "''") & "'," & vbCrLf
                        Case dbTypes.varcharMax
                            Dim val As String = itemsToAdd.Item(count)
                            command.CommandText += "'" & Replace(val, "'", "''") & "'," & vbCrLf
                        Case dbTypes.bool
                            If CBool(itemsToAdd.Item(count)) Then
                                command.CommandText += "1," & vbCrLf
                            Else
                                command.CommandText += "0," & vbCrLf
                            End If

                        Case dbTypes.int
                            Dim val As Integer = itemsToAdd.Item(count)
                            command.CommandText += val.ToString & "," & vbCrLf

                        Case dbTypes.long
                            Dim val As Long = itemsToAdd.Item(count)
                            command.CommandText += val.ToString & "," & vbCrLf
                        Case dbTypes.datetime
                            Dim val As Date = itemsToAdd.Item(count)
                            command.CommandText += "'" & formatDateToUNIXtimestamp(val).ToString & "'," & vbCrLf
                        ' These types are formatted by columnValueParameter, which receives the
                        ' command and the slot index and returns the text placed in the VALUES
                        ' list.
                        Case dbTypes.serialized, dbTypes.encrypted, dbTypes.float
                            command.CommandText += columnValueParameter(command, count, itemsToAdd.Item(count), column.type) & "," & vbCrLf
                    End Select
                    count += 1
                Next
                command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(",")) & ")"

                command.ExecuteNonQuery()
                Return New DALOperationResult(True, "", Nothing)
            End Using
        Catch ex As Exception
            Return New DALOperationResult(False, ex.Message, ex)
        End Try
    End Function


    ''' <summary>
    ''' Forwards to obtainListResults with the given sort/limit condition; the overload below passes
    ''' Nothing for it.
    ''' </summary>
    Overrides Function getList(ByVal tableName As String, columns As List(Of sqlColumnProperties), objectType As Type, topResults As sortResultsCondition, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
        Return obtainListResults(tableName, columns, objectType, topResults, conditions)
    End Function

    Overrides Function getList(ByVal tableName As String, columns As List(Of sqlColumnProperties), objectType As Type, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
        Return obtainListResults(tableName, columns, objectType, Nothing, conditions)

    End Function
    ''' <summary>
    ''' Selects all rows of the table that match the conditions and appends the ordering text from
    ''' topResults. It then creates one objectType instance per row and fills the properties named
    ''' after the columns. objectType needs a public parameterless constructor, and any failure
    ''' outside the per-column handlers is logged and yields an empty list.
    ''' </summary>
    Private Function obtainListResults(ByVal tableName As String, columns As List(Of sqlColumnProperties), objectType As Type, topResults As sortResultsCondition, ByVal ParamArray conditions() As selectCondition) As List(Of Object)
        Dim listResult As New List(Of Object)
        Try
            Dim command As DbCommand
            Using connection As DbConnection = getSqlConnection()
                command = getSqlCommandObject(connection)
                command.CommandText = ""
                command.CommandText += "SELECT * FROM [" & tableName & "] "
                If conditions.Length > 0 Then
                    Dim logicCondition As String = "AND"
                    command.CommandText += "WHERE "
                    For Each cd In conditions
                        Dim operatorToUseString As String = "="
                        Select Case cd.operatorToUse
                            Case selectCondition.operatorEnum.equals
                                operatorToUseString = "="
                            Case selectCondition.operatorEnum.greaterThan
                                operatorToUseString = ">"
                            Case selectCondition.operatorEnum.smallerThan
                                operatorToUseString = "<"
                            Case selectCondition.operatorEnum.beginsWith
                                ' Pattern operators compare using a case- and accent-insensitive
                                ' collation, so beginsWith "cafe" also matches text starting with
                                ' "Café".
                                operatorToUseString = " COLLATE Latin1_General_CI_AI LIKE "
                                cd.conditionString += "%"
                            Case selectCondition.operatorEnum.endsWith
                                operatorToUseString = " COLLATE Latin1_General_CI_AI LIKE "
                                cd.conditionString = "%" & cd.conditionString
                            Case selectCondition.operatorEnum.contains
                                operatorToUseString = " COLLATE Latin1_General_CI_AI LIKE "
                                cd.conditionString = "%" & cd.conditionString & "%"

                        End Select
                        ' Joiners and parentheses follow the same rules as in insert: each
                        ' condition's flags decide the text written after it.
                        If cd.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
                            logicCondition = "AND"
                        Else
                            logicCondition = "OR"
                        End If
                        If cd.beginsParenthesis Then logicCondition = logicCondition & " ("
                        If cd.endsParenthesis Then logicCondition = ") " & logicCondition
                        If cd.conditionString <> "" Then
                            command.CommandText += cd.name & operatorToUseString & "'" & cd.conditionString.Replace("'", "''") & "' " & logicCondition & " "
                        ElseIf cd.conditionInt <> Int32.MinValue Then
                            command.CommandText += cd.name & operatorToUseString & cd.conditionInt.ToString & " " & logicCondition & " "
                        ElseIf cd.conditionDate <> Nothing Then
                            ' Unlike the update and delete paths, the date timestamp is written
                            ' here without quotes.
                            command.CommandText += cd.name & operatorToUseString & " " & formatDateToUNIXtimestamp(cd.conditionDate).ToString & " " & logicCondition & " "
                        ElseIf cd.conditionSerielizedObject <> Nothing Then
                            command.CommandText += cd.name & operatorToUseString & "'" & Replace(cd.conditionSerielizedObject, "'", "''") & "' " & logicCondition & " "
                        ElseIf cd.conditionEncryptedObject <> Nothing Then
                            command.CommandText += cd.name & operatorToUseString & "'" & Replace(cd.conditionEncryptedObject, "'", "''") & "' " & logicCondition & " "
                        End If
                    Next
                    ' The trailing joiner is cut as in insert, but no semicolon is added, so the
                    ' ordering text can still be appended.
                    command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" " & logicCondition & " "))
                End If

                Dim toptoAdd As String = ""
                ' The Azure form of the ordering text is appended after the WHERE clause, or
                ' directly after the table name when there are no conditions.
                If Not topResults Is Nothing Then
                    toptoAdd = topResults.orderString(sortResultsCondition.dbTypeEnum.Azure)
                    command.CommandText += " " & toptoAdd
                End If
                Dim dataReader As DbDataReader = command.ExecuteReader
                While dataReader.Read
                    Dim objectToAdd = Activator.CreateInstance(objectType)
                    For Each column As sqlColumnProperties In columns

                        Select Case column.type
                            Case dbTypes.serialized
                                ' NULL and empty serialized cells both set the property to an
                                ' empty string; any other text is deserialized. A property that
                                ' rejects the value keeps its default without stopping the row.
                                If IsDBNull(dataReader.Item(column.name)) = False Then
                                    If dataReader.Item(column.name) <> "" Then
                                        Try
                                            CallByName(objectToAdd, column.name, CallType.Set, serializer.stringToObject(CStr(dataReader.Item(column.name))))
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        Try
                                            CallByName(objectToAdd, column.name, CallType.Set, "")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Else
                                    Try
                                        CallByName(objectToAdd, column.name, CallType.Set, "")
                                    Catch ex As Exception

                                    End Try
                                End If
                            Case dbTypes.encrypted
                                ' Compares the serialized forms of the cell text and of "", so an
                                ' empty or NULL cell sets "" and anything else is decrypted and
                                ' deserialized. This branch has no handler of its own, so a failed
                                ' decrypt or assignment ends the whole read and the method returns
                                ' an empty list.
                                If serializer.objectToString(dataReader.Item(column.name).ToString) <> serializer.objectToString("") Then
                                    CallByName(objectToAdd, column.name, CallType.Set, serializer.stringToObject(Encrypt.DecryptText(CStr(dataReader.Item(column.name)))))
                                Else
                                    Try
                                        CallByName(objectToAdd, column.name, CallType.Set, "")
                                    Catch ex As Exception

                                    End Try
                                End If
                            ' The stored int is read as a UNIX timestamp and converted back to a
                            ' Date. A NULL cell fails CLng, and the property keeps its default.
                            Case dbTypes.datetime
                                Try
                                    CallByName(objectToAdd, column.name, CallType.Set, dateFromUNIXtimestamp(CLng(dataReader.Item(column.name))))
                                Catch ex As Exception

                                End Try
                            ' Other types are assigned as the reader returns them, and a failed
                            ' assignment is skipped.
                            Case Else
                                Try
                                    CallByName(objectToAdd, column.name, CallType.Set, dataReader.Item(column.name))
                                Catch ex As Exception

                                End Try
                        End Select

                    Next
                    listResult.Add(objectToAdd)
                End While
                Return listResult
            End Using

        Catch ex As Exception
            log.Anotacion(ex)
            Return New List(Of Object)
        End Try

    End Function

    ''' <summary>
    ''' Returns the table's row count. Unlike most methods here, it lets errors propagate to the
    ''' caller.
    ''' </summary>
    Public Overrides Function count(tablename As String) As Long
        Dim command As DbCommand
        Using connection As DbConnection = getSqlConnection()
            command = getSqlCommandObject(connection)
            command.CommandText += "SELECT count(*) FROM [" & tablename & "] "
            Return CLng(command.ExecuteScalar)
        End Using
    End Function


    ''' <summary>
    ''' Returns a new GUID as 32 hexadecimal digits without hyphens.
    ''' </summary>
    Private Function GenerateToken() As String
        Return Guid.NewGuid.ToString("N")
    End Function


    'NUEVO MODO DE GUARDAR FILES
    Sub fileDepotInsertIntoFileBinaries(filePathInServer As String, fileId As Integer)
        ' Stores one file in FileDepot inside a TransactionScope, so the row insert, the
        ' FILESTREAM write and the length check share one transaction. The scope is completed only
        ' when the stored data has a length above zero. Any other outcome rolls back when the
        ' scope is disposed and then throws an error naming the file.
        Dim ResultadoGuardarArchivoEnDb As Boolean
        ' Connections opened inside this scope enlist in its transaction, which
        ' GET_FILESTREAM_TRANSACTION_CONTEXT needs in order to return a context for SqlFileStream.
        Using scope As System.Transactions.TransactionScope = New System.Transactions.TransactionScope
            Dim connection As DbConnection = getSqlConnection()
            Dim serverPath As String
            Dim serverTraxn() As Byte
            ' The file's SHA-256 is the key later used to find the row, its thumbnails and its
            ' content.
            Dim shaForThisFile As String = sha256.GetFileSha(filePathInServer)

            Try
                Using connection
                    Dim cmd As DbCommand = getSqlCommandObject(connection)

                    ' Inserting and selecting in one batch returns the new row's FILESTREAM path
                    ' and the transaction context in a single round trip. The select filters on
                    ' both SHA and fileId.
                    cmd.CommandText += "INSERT INTO FileDepot (fileId,SHA) values (@fileId,@sha);" & _
                        "SELECT fileStream.PathName(), GET_FILESTREAM_TRANSACTION_CONTEXT(),SHA FROM FileDepot WHERE SHA=@sha AND fileId=@fileId;"

                    addParameter(cmd, "@fileId", fileId, SqlDbType.Int)
                    addParameter(cmd, "@sha", shaForThisFile, SqlDbType.VarChar)

                    ' Only the first row is read, because the path and context are all
                    ' SaveFileStream needs to open the blob for writing.
                    Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        rdr.Read()
                        serverPath = rdr.GetSqlString(0).Value
                        serverTraxn = rdr.GetSqlBinary(1).Value
                        rdr.Close()
                    End Using
                End Using
                ' Runs after the reader and connection are disposed but still inside the
                ' transaction scope that the context belongs to.
                ResultadoGuardarArchivoEnDb = SaveFileStream(filePathInServer, serverPath, serverTraxn)
            Catch ex As Exception
                log.Anotacion(ex)
                ResultadoGuardarArchivoEnDb = False
            End Try
            ' The length check runs even when the write failed. A positive length completes the
            ' scope, while zero marks the insert as failed so the scope rolls back when disposed.
            If Me.getFileLenghtInBytes(shaForThisFile) > 0 Then
                scope.Complete()
            Else
                ResultadoGuardarArchivoEnDb = False
            End If
        End Using
        ' Thrown only after the scope is disposed, so the rollback has already happened when the
        ' caller sees the error.
        If ResultadoGuardarArchivoEnDb = False Then Throw New Exception("No se ha podido insertar " & System.IO.Path.GetFileName(filePathInServer))
    End Sub


    ''' <summary>
    ''' Reads the whole thumbnail file into memory and stores it as Base64 text on every FileDepot
    ''' row with this SHA. Errors propagate to the caller.
    ''' </summary>
    Sub fileDepotInsertThumbnailSmall(ByVal filePathInServer As String, ByVal sha As String)
        Dim connection As DbConnection = getSqlConnection()
        Using connection
            Dim thumbnail_small As String = Convert.ToBase64String(IO.File.ReadAllBytes(filePathInServer))
            Dim cmd As DbCommand = getSqlCommandObject(connection)

            cmd.CommandText += "UPDATE fileDepot SET thumbnail_small_base64 = @thumbnail_small WHERE sha=@sha;"

            addParameter(cmd, "@sha", sha, SqlDbType.VarChar)
            addParameter(cmd, "@thumbnail_small", thumbnail_small, SqlDbType.VarChar)

            cmd.ExecuteNonQuery()
        End Using
    End Sub
    Function fileDepotGetThumbnailSmallInBase64(sha() As String) As List(Of String())

        Dim connection As DbConnection = getSqlConnection()
        Using connection
            Dim c As Integer = 0
            Dim cmd As DbCommand = getSqlCommandObject(connection)
            cmd.CommandText += "SELECT DISTINCT thumbnail_small_base64,SHA FROM FileDepot WHERE "
            For Each s In sha
                cmd.CommandText += "sha=@sha" & c.ToString & " OR "
                addParameter(cmd, "@sha" & c.ToString, s, SqlDbType.VarChar)
                c += 1
            Next
            cmd.CommandText = cmd.CommandText.Substring(0, cmd.CommandText.LastIndexOf(" OR "))
            Dim sqlDataReader As DbDataReader = cmd.ExecuteReader()
            Dim result As New List(Of String())
            Do While sqlDataReader.Read = True
                Dim thumb As Object = sqlDataReader.Item("thumbnail_small_base64")
                Dim sh As Object = sqlDataReader.Item("SHA")
                If IsDBNull(thumb) = False Then 'QUE YA EXISTA EL THUMB
                    result.Add({thumb, sh})
                End If
            Loop

            Return result
        End Using

    End Function

    ''' <summary>
    ''' Works like the small-thumbnail update, but the Base64 text goes straight into the SQL;
    ''' Base64 contains no single quotes, so the literal stays closed. All errors are swallowed, so
    ''' the caller cannot tell whether the update happened.
    ''' </summary>
    Sub fileDepotInsertThumbnailBig(ByVal filePathInServer As String, ByVal sha As String)
        Try
            Dim connection As DbConnection = getSqlConnection()

            Using connection
                Dim thumbnail_big As String = Convert.ToBase64String(IO.File.ReadAllBytes(filePathInServer))
                Dim cmd As DbCommand = getSqlCommandObject(connection)

                cmd.CommandText += "UPDATE fileDepot SET thumbnail_big_base64 = '" & thumbnail_big & "' WHERE sha=@sha;"
                addParameter(cmd, "@sha", sha, SqlDbType.VarChar)

                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same query shape and rules as fileDepotGetThumbnailSmallInBase64 but reads the big
    ''' thumbnail column instead.
    ''' </summary>
    Function fileDepotGetThumbnailBigInBase64(sha() As String) As List(Of String())
        Dim connection As DbConnection = getSqlConnection()
        Using connection
            Dim c As Integer = 0
            Dim cmd As DbCommand = getSqlCommandObject(connection)
            cmd.CommandText += "SELECT DISTINCT thumbnail_big_base64,SHA FROM FileDepot WHERE "
            For Each s In sha
                cmd.CommandText += "sha=@sha" & c.ToString & " OR "
                addParameter(cmd, "@sha" & c.ToString, s, SqlDbType.VarChar)
                c += 1
            Next
            cmd.CommandText = cmd.CommandText.Substring(0, cmd.CommandText.LastIndexOf(" OR "))
            Dim sqlDataReader As DbDataReader = cmd.ExecuteReader()
            Dim result As New List(Of String())
            Do While sqlDataReader.Read = True
                Dim thumb As Object = sqlDataReader.Item("thumbnail_big_base64")
                Dim sh As Object = sqlDataReader.Item("SHA")
                If IsDBNull(thumb) = False Then 'QUE YA EXISTA EL THUMB
                    result.Add({thumb, sh})
                End If
            Loop

            Return result
        End Using
    End Function

    ''' <summary>
    ''' Copies the local file into the FILESTREAM blob in 524288-byte chunks, encrypting each chunk
    ''' separately with the configured secret. The blob therefore holds a sequence of independently
    ''' encrypted chunks. Returns False, after logging, if opening, reading, encrypting or writing
    ''' fails.
    ''' </summary>
    Private Function SaveFileStream(clientPath As String, serverPath As String, serverTxn() As Byte) As Boolean
        Try
            Dim encryptedLength As Integer = 0, decryptedLength As Integer = 0
            Dim aes As New cryptoLib.Crypto
            Dim pwd As String = databaseSettings.secret
            Using sourceStream As New IO.FileStream(clientPath, IO.FileMode.Open, IO.FileAccess.Read)
                Using DestinationStream As New SqlFileStream(serverPath, serverTxn, IO.FileAccess.Write)
                    Dim buffer(524287) As Byte
                    Dim bytesRead As Integer
                    While (InlineAssignHelper(bytesRead, sourceStream.Read(buffer, 0, buffer.Length))) > 0
                        decryptedLength += bytesRead
                        ' A short read shrinks the buffer to the number of bytes read so no stale
                        ' bytes are encrypted. From then on the buffer keeps that smaller size.
                        If bytesRead < 524288 Then System.Array.Resize(buffer, bytesRead)
                        Try
                            Dim encryptedBytes() As Byte = aes.EncryptBytes(buffer, pwd)
                            encryptedLength += encryptedBytes.Length
                            DestinationStream.Write(encryptedBytes, 0, encryptedBytes.Length)
                            DestinationStream.Flush()
                            ' Clears the plain-text bytes from memory once their encrypted form
                            ' has been written.
                            Array.Clear(buffer, 0, buffer.Length)
                        Catch ex As Exception
                            ' A chunk that is not stored fails the whole file.
                            Throw
                        End Try
                    End While
                End Using
            End Using
            Return True
        Catch ex As Exception
            log.Anotacion(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes every FileDepot row for the file id, together with its FILESTREAM data, and returns
    ''' the number of rows removed as an untyped result.
    ''' </summary>
    Function fileDepotRemoveFileStream(fileId As Integer)
        Dim connection As DbConnection = getSqlConnection()
        Using connection
            Dim cmd As DbCommand = getSqlCommandObject(connection)

            cmd.CommandText += "DELETE FROM FileDepot WHERE fileId=@fileId "

            addParameter(cmd, "@fileId", fileId, SqlDbType.Int)

            fileDepotRemoveFileStream = cmd.ExecuteNonQuery()
        End Using
    End Function
    ''' <summary>
    ''' Looks up the blob by SHA inside a TransactionScope and streams its decrypted content into
    ''' the given stream. When a response is passed, it is flushed after each chunk. Errors are
    ''' logged and swallowed, so a caller sees a failure only as missing or partial output.
    ''' </summary>
    Public Sub fileDepotStreamFileBinary(fileSha As String, ByRef stream As System.IO.Stream, Optional ByRef response As HttpResponse = Nothing)

        Using scope As System.Transactions.TransactionScope = New System.Transactions.TransactionScope

            Dim connection As DbConnection = getSqlConnection()

            Try
                Dim serverPath As String
                Dim serverTxn() As Byte
                Using connection
                    Dim cmd As DbCommand = getSqlCommandObject(connection)

                    ' The transaction context exists only inside the scope's transaction, which is
                    ' why both the lookup and the read happen before Complete.
                    cmd.CommandText += "SELECT fileStream.PathName(), GET_FILESTREAM_TRANSACTION_CONTEXT() FROM fileDepot WHERE SHA=@sha;"

                    addParameter(cmd, "@sha", fileSha, SqlDbType.VarChar)

                    Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        rdr.Read()
                        If rdr.FieldCount = 0 Then
                            Exit Sub
                        End If
                        serverPath = rdr.GetSqlString(0).Value
                        serverTxn = rdr.GetSqlBinary(1).Value
                        rdr.Close()
                    End Using
                End Using
                ' readFileStream disposes the caller's stream when it finishes.
                readFileStream(stream, serverPath, serverTxn, response)
                scope.Complete()
            Catch ex As Exception
                log.Anotacion(ex)
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Reads the blob one buffer at a time, decrypts each read separately and writes the plain
    ''' bytes to the caller's stream. The caller's stream is closed and disposed here, so it cannot
    ''' be used afterwards.
    ''' </summary>
    Private Overloads Sub readFileStream(ByRef stream As IO.Stream, serverPath As String, serverTxn() As Byte, Optional ByRef response As HttpResponse = Nothing)
        Dim aes As New cryptoLib.Crypto
        Dim pwd As String = databaseSettings.secret
        Dim encryptedLength As Integer = 0, decryptedLength As Integer = 0
        Using sourceStream As New SqlFileStream(serverPath, serverTxn, IO.FileAccess.Read)
            Using stream
                ' The buffer is 32 bytes larger than the chunks SaveFileStream encrypts. Because
                ' each read is decrypted on its own, reads must line up with the encrypted chunks
                ' the writer produced.
                Dim buffer(524319) As Byte
                Dim bytesRead As Integer
                While (InlineAssignHelper(bytesRead, sourceStream.Read(buffer, 0, buffer.Length))) > 0
                    decryptedLength += bytesRead
                    ' A short read shrinks the buffer so only the bytes read are decrypted; the
                    ' buffer then keeps that smaller size.
                    If bytesRead < 524320 Then System.Array.Resize(buffer, bytesRead)

                    Dim decryptedBytes() As Byte = aes.DecryptBytes(buffer, pwd)
                    encryptedLength += decryptedBytes.Length
                    stream.Write(decryptedBytes, 0, decryptedBytes.Length)
                    sourceStream.Flush()
                    ' Flushing after each chunk sends decrypted data to the HTTP client as it is
                    ' produced, instead of buffering the whole file.
                    If response IsNot Nothing Then response.Flush()
                    Array.Clear(buffer, 0, buffer.Length)
                End While
                sourceStream.Close()
            End Using
            stream.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the DATALENGTH of the blob for this SHA as text. The caller compares it with 0
    ''' through implicit conversion.
    ''' </summary>
    Private Function getFileLenghtInBytes(sha As String) As String
        Dim connection As DbConnection = getSqlConnection()
        Using connection
            Dim cmd As DbCommand = getSqlCommandObject(connection)

            cmd.CommandText += "SELECT DATALENGTH(fileStream) FROM fileDepot WHERE sha=@sha;"
            addParameter(cmd, "@sha", sha, SqlDbType.VarChar)
            Return CStr(cmd.ExecuteScalar)
        End Using
    End Function

    ''' <summary>
    ''' Assigns and returns the value, so the read loops can store bytesRead and test it in one
    ''' While condition. For example, a read of 1200 bytes sets bytesRead to 1200 and the loop
    ''' continues.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, value As T) As T
        target = value
        Return value
    End Function
End Class
