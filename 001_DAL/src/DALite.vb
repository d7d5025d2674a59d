Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Data.SQLite

''' <summary>
''' Marked serializable for .NET serialization; each operation opens and disposes its own
''' connection, so no open connection is held as instance state.
''' </summary>
<Serializable()>
Public Class DALite
    Inherits DAL

    ''' <summary>
    ''' Settings loaded from the directory given to the constructor; getSqlConnection reads
    ''' sqlLiteDatabasePath from it on every call to decide whether the database file must be
    ''' created first.
    ''' </summary>
    Private Property databaseSettings As databaseSettings
    ''' <summary>
    ''' Built once in the constructor but read afresh by getSqlConnection on each call, so assigning
    ''' a new value redirects all later operations without building a new object.
    ''' </summary>
    Property connectionString As String

    ''' <summary>
    ''' Both values are computed here and nothing catches errors, so any exception from loading the
    ''' settings propagates out of New.
    ''' </summary>
    Sub New(ByVal connectionSettingsDirectoryPath As String)
        databaseSettings = New databaseSettings(connectionSettingsDirectoryPath)
        ' The connection string comes from the settings' defaultConnectionString with the argument
        ' 30 and is then used unchanged for every later connection.
        connectionString = databaseSettings.defaultConnectionString(30)
    End Sub


    Private Shared _command As DbCommand
    ''' <summary>
    ''' Private wrapper used by every query method; it returns a fresh command bound to the given
    ''' connection.
    ''' </summary>
    Private Shared Function getSqlCommandObject(connection As DbConnection) As DbCommand
        Return getNewSqlCommandObject(connection)
    End Function

    ''' <summary>
    ''' Public and Shared, so code outside this class can get a SQLite command for a connection it
    ''' opened itself.
    ''' </summary>
    Public Shared Function getNewSqlCommandObject(connection As DbConnection) As DbCommand
        Dim comando As New SQLiteCommand(connection)
        ' In ADO.NET a CommandTimeout of 0 means no limit, so long statements such as the batched
        ' text from insert are not cut off by a timeout.
        comando.CommandTimeout = 0
        Return comando
    End Function

    ''' <summary>
    ''' Returns an already opened connection; every caller wraps it in Using, so it is closed and
    ''' disposed when the operation ends.
    ''' </summary>
    Private Function getSqlConnection() As DbConnection

        ' The file check uses sqlLiteDatabasePath while the connection uses connectionString, so
        ' both must name the same file for the create-on-first-use step to have any effect.
        If Not System.IO.File.Exists(databaseSettings.sqlLiteDatabasePath) Then
            ' CreateFile makes an empty database file, so the first call against a new path
            ' succeeds and tables can then be made with createTableIfNotExists.
            System.Data.SQLite.SQLiteConnection.CreateFile(databaseSettings.sqlLiteDatabasePath)
        End If


        getSqlConnection = New System.Data.SQLite.SQLiteConnection(connectionString)

        ' An unreachable or locked database throws here, inside whichever method called this one;
        ' most of them catch it and return a failure value, while testConnection and count let it
        ' propagate.
        getSqlConnection.Open()
    End Function

    ''' <summary>
    ''' Adds a parameter named name carrying value, then sets its DbType from type; the parameter is
    ''' looked up again by name, so name must be unique within the command.
    ''' </summary>
    Private Sub addParameter(ByRef comando As DbCommand, ByVal name As String, ByVal value As String, ByVal type As SqlDbType)
        comando.Parameters.Add(New System.Data.SqlClient.SqlParameter(name, value))
        comando.Parameters.Item(name).DbType = type
    End Sub

    ''' <summary>
    ''' Returns True only when sqlite_master lists a table with that name; any error, including a
    ''' failure to open the database, also yields False, so False does not tell a missing table from
    ''' a broken connection.
    ''' </summary>
    Function checkIfTableExists(ByVal tableName As String) As Boolean
        Try
            Using connection As DbConnection = getSqlConnection()
                Dim comando As DbCommand = getSqlCommandObject(connection)

                ' Single quotes in the name are doubled so the literal stays closed, and COLLATE
                ' NOCASE makes the match ignore ASCII letter case, e.g. "Users" finds a table
                ' created as "users".
                comando.CommandText = "SELECT name FROM sqlite_master WHERE type='table' AND name='" & Replace(tableName, "'", "''") & "' COLLATE NOCASE;"

                ' ExecuteScalar returns Nothing when no row matches, so any returned name means
                ' the table exists.
                Return comando.ExecuteScalar() IsNot Nothing
            End Using

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one CREATE TABLE IF NOT EXISTS statement from the column list and runs it; SQLite
    ''' leaves an existing table as it is, so columns added to the list later are not added to that
    ''' table. Errors come back as a failed DALOperationResult carrying the message and exception.
    ''' </summary>
    Overrides Function createTableIfNotExists(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties)) As DALOperationResult

        Try
            Using connection As DbConnection = getSqlConnection()
                Dim additionalSql As String = ""
                Dim comando As DbCommand = getSqlCommandObject(connection)

                ' A null column list is turned into an exception here so it reaches the Catch
                ' below and is reported as a failed result.
                If columns Is Nothing Then
                    Throw New Exception("Objeto columns vacío")
                End If

                ' The table name is wrapped in brackets, which SQLite accepts as identifier
                ' quoting, so names with spaces or reserved words still work.
                comando.CommandText += "CREATE TABLE IF NOT EXISTS [" & tableName & "] (" + vbNewLine


                ' Each column adds "[name] TYPE" and a comma; varchar, varcharMax, serialized and
                ' encrypted map to TEXT, bool, int, long and datetime to INTEGER, and float to
                ' REAL.
                For Each col As sqlColumnProperties In columns
                    Select Case col.type
                        Case dbTypes.varchar
                            comando.CommandText += "[" & col.name & "] " & "TEXT"
                        Case dbTypes.varcharMax
                            comando.CommandText += "[" & col.name & "] " & "TEXT"
                        Case dbTypes.bool
                            comando.CommandText += "[" & col.name & "] " & "INTEGER"
                        Case dbTypes.int
                            comando.CommandText += "[" & col.name & "] " & "INTEGER"
                        Case dbTypes.long
                            comando.CommandText += "[" & col.name & "] " & "INTEGER"
                        Case dbTypes.serialized
                            comando.CommandText += "[" & col.name & "] " & "TEXT"
                        Case dbTypes.datetime
                            comando.CommandText += "[" & col.name & "] " & "INTEGER"
                        Case dbTypes.encrypted
                            comando.CommandText += "[" & col.name & "] " & "TEXT"
                        Case dbTypes.float
                            comando.CommandText += "[" & col.name & "] " & "REAL"
                    End Select

                    ' The primary key clause follows the type text, e.g. "[Id] INTEGER PRIMARY KEY
                    ' NOT NULL".
                    If col.isPrimaryKey Then
                        comando.CommandText += " PRIMARY KEY NOT NULL"
                    End If

                    comando.CommandText += ","

                    ' Foreign keys are collected separately because SQLite's grammar puts table
                    ' constraints after all column definitions; each one cascades deletes from the
                    ' referenced table.
                    If col.isForeignKey = True Then
                        additionalSql += "FOREIGN KEY (" + col.name + ") REFERENCES " + col.foreignKeyTable + "(" + col.foreignKeyField + ") " + "ON DELETE CASCADE,"
                    End If

                Next

                ' With foreign keys, the last column keeps its comma and the constraint list loses
                ' its own; without them, the column list loses its final comma. Example: Id int
                ' primary key and OwnerId int referencing Owners(Id) give "[Id] INTEGER PRIMARY
                ' KEY NOT NULL,[OwnerId] INTEGER,FOREIGN KEY (OwnerId) REFERENCES Owners(Id) ON
                ' DELETE CASCADE".
                If Not additionalSql = "" Then
                    additionalSql = additionalSql.Substring(0, additionalSql.Length - 1)
                    comando.CommandText += additionalSql
                Else
                    comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.Length - 1)
                End If

                comando.CommandText += ");" & vbNewLine

                ' The statement runs here; the Using block then closes the connection before the
                ' success result is returned.
                comando.ExecuteNonQuery()

            End Using
            Return New DALOperationResult(True, "")
        Catch ex As Exception
            Return New DALOperationResult(False, ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns a new array in which every single quote is doubled, e.g. "O'Neil" becomes "O''Neil";
    ''' assigning to the loop variable leaves the input array unchanged.
    ''' </summary>
    Private Function escapeSingleQuote(ByVal strings() As String) As String()

        Dim listaString As New List(Of String)

        For Each item As String In strings
            item = item.Replace("'", "''")
            listaString.Add(item)
        Next

        Return listaString.ToArray
    End Function


    ''' <summary>
    ''' Applies a whole batch to one table through one command: first one DELETE per item in
    ''' itemsToRemove, then one DELETE per group in removeconditions, then one UPDATE per group in
    ''' updateConditions, then one INSERT per item in itemsToAdd. All statements are concatenated
    ''' into one text and run by a single ExecuteNonQuery, so their order in the text is their order
    ''' of execution.
    ''' </summary>
    Overrides Function insert(ByVal tableName As String, ByVal itemsToAdd As List(Of Object), ByVal itemsToRemove As List(Of Object), ByVal itemsToUpdateNewValues As List(Of Object), ByVal itemsToUpdateColumnNames As List(Of Object), ByVal columns As List(Of sqlColumnProperties), ByVal updateConditions As List(Of selectCondition()), ByVal removeconditions As List(Of selectCondition())) As DALOperationResult
        ' The bracketed name is reused in every statement built below.
        tableName = "[" & tableName & "]"
        'Consigo valores de tramites a remover
        Dim comando As DbCommand = Nothing
        ' comando is declared outside the Try so the Catch can log whatever text was built before
        ' the failure.
        Try

            Using connection As DbConnection = getSqlConnection()

                comando = getSqlCommandObject(connection)
                comando.CommandText = ""
                ' itemsToRemove and itemsToAdd are iterated without a null check, so callers pass
                ' empty lists when there is nothing to remove or add.
                For Each itemToRemove In itemsToRemove
                    comando.CommandText += "DELETE FROM " + tableName + " WHERE "
                    ' Each removed item is matched on every listed column, reading the property of
                    ' the same name through CallByName; float columns have no case here and add no
                    ' term to the match.
                    For Each col As sqlColumnProperties In columns
                        Select Case col.type
                            Case dbTypes.varchar
                                ' Text values are quoted with their single quotes doubled; e.g.
                                ' Name "O'Neil" yields "Name = 'O''Neil' AND".
                                comando.CommandText += col.name + " = '" + CallByName(itemToRemove, col.name, CallType.Get).ToString.Replace("'", "''") + "' AND" & vbNewLine
                            Case dbTypes.varcharMax
                                comando.CommandText += col.name + " = '" + CallByName(itemToRemove, col.name, CallType.Get).ToString.Replace("'", "''") + "' AND" & vbNewLine
                            Case dbTypes.bool
                                If CallByName(itemToRemove, col.name, CallType.Get) Then
                                    comando.CommandText += col.name + " = 1 AND" & vbNewLine
                                Else
                                    comando.CommandText += col.name + " = 0 AND" & vbNewLine
                                End If
                            Case dbTypes.int
                                comando.CommandText += col.name + " = " + CallByName(itemToRemove, col.name, CallType.Get).ToString + " AND" & vbNewLine
                            Case dbTypes.long
                                comando.CommandText += col.name + " = " + CallByName(itemToRemove, col.name, CallType.Get).ToString + " AND" & vbNewLine
                            Case dbTypes.serialized
                                ' Serialized and encrypted columns are compared on their stored
                                ' form, so the item's value is serialized, and for encrypted
                                ' columns encrypted, just as insert writes it; the match holds
                                ' only if the same input gives the same stored text each time.
                                comando.CommandText += col.name + " = '" + serializer.objectToString(CallByName(itemToRemove, col.name, CallType.Get)).Replace("'", "''") + "' AND" & vbNewLine
                            Case dbTypes.datetime
                                ' Dates are compared as the number returned by
                                ' formatDateToUNIXtimestamp, the same form the datetime case of
                                ' insert writes.
                                comando.CommandText += col.name + " = " + formatDateToUNIXtimestamp(CDate(CallByName(itemToRemove, col.name, CallType.Get))).ToString + " AND" & vbNewLine
                            Case dbTypes.encrypted
                                comando.CommandText += col.name + " = '" + Encrypt.EncryptText(serializer.objectToString(CallByName(itemToRemove, col.name, CallType.Get))).Replace("'", "''") + "' AND" & vbNewLine
                        End Select
                    Next

                    ' Cuts the text at the last "AND" to drop the trailing connector; e.g. "DELETE
                    ' FROM [T] WHERE Id = 5 AND Name = 'x' AND" ends as "... Name = 'x' ;".
                    comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf("AND")) & ";" & vbNewLine
                Next


                ' additionalOperators holds the connector written after each condition; the last
                ' one is trimmed once a group is complete.
                Dim additionalOperators As String = "AND"


                ' Each array in removeconditions becomes its own DELETE whose WHERE clause joins
                ' that array's conditions in order.
                If Not removeconditions Is Nothing Then
                    If removeconditions.Count > 0 Then
                        For Each arrayOfConditions As selectCondition() In removeconditions

                            comando.CommandText += "DELETE FROM " + tableName + " WHERE "
                            For Each condition As selectCondition In arrayOfConditions

                                Dim queryCharacter As String = "="

                                ' equals, greaterThan and smallerThan map to =, > and <; the three
                                ' text matches map to LIKE with % added at the end (beginsWith),
                                ' the start (endsWith) or both (contains). This " LIKE" has no
                                ' trailing space, which still parses because the quoted value
                                ' follows directly.
                                Select Case condition.operatorToUse
                                    Case selectCondition.operatorEnum.equals
                                        queryCharacter = "="
                                    Case selectCondition.operatorEnum.greaterThan
                                        queryCharacter = ">"
                                    Case selectCondition.operatorEnum.smallerThan
                                        queryCharacter = "<"
                                    Case selectCondition.operatorEnum.endsWith
                                        queryCharacter = " LIKE"
                                        ' The wildcard is written into conditionString itself
                                        ' before that value is quoted below.
                                        condition.conditionString = "%" & condition.conditionString
                                    Case selectCondition.operatorEnum.beginsWith
                                        queryCharacter = " LIKE"
                                        condition.conditionString += "%"
                                    Case selectCondition.operatorEnum.contains
                                        queryCharacter = " LIKE"
                                        condition.conditionString = "%" & condition.conditionString & "%"
                                End Select

                                ' The connector is written after the condition it belongs to, so a
                                ' condition's ANDorOR decides how the next condition joins it.
                                If condition.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
                                    additionalOperators = "AND"
                                Else
                                    additionalOperators = "OR"
                                End If


                                ' An opening parenthesis goes after the connector, so it opens
                                ' before the next condition; a closing one goes before the
                                ' connector, so it closes right after this one. Example: a (AND,
                                ' begins), b (OR), c (AND, ends), d gives "a='1' AND ( b='2' OR
                                ' c='3' ) AND d='4'".
                                If condition.beginsParenthesis Then
                                    additionalOperators += " ("
                                End If

                                If condition.endsParenthesis Then
                                    additionalOperators = ") " & additionalOperators
                                End If

                                ' The value used is the first one set, in this order: non-empty
                                ' conditionString, conditionInt other than Int32.MinValue,
                                ' conditionDate other than its default, conditionSerielizedObject,
                                ' conditionEncryptedObject. Text values are quoted with single
                                ' quotes doubled; numbers and dates are written unquoted.
                                If Not condition.conditionString = "" Then
                                    comando.CommandText += condition.name & queryCharacter & "'" & condition.conditionString.Replace("'", "''") & "' " & additionalOperators & " "
                                ElseIf Not condition.conditionInt = Int32.MinValue Then
                                    comando.CommandText += condition.name & queryCharacter & condition.conditionInt.ToString & " " & additionalOperators & " "
                                ElseIf Not condition.conditionDate = Nothing Then
                                    comando.CommandText += String.Concat(condition.name & queryCharacter, formatDateToUNIXtimestamp(condition.conditionDate).ToString(), " ", additionalOperators, " ")
                                ElseIf Not condition.conditionSerielizedObject = Nothing Then
                                    comando.CommandText += condition.name & queryCharacter & "'" & condition.conditionSerielizedObject.Replace("'", "''") & "' " & additionalOperators & " "
                                ElseIf Not condition.conditionEncryptedObject = Nothing Then
                                    comando.CommandText += condition.name & queryCharacter & "'" & condition.conditionEncryptedObject.Replace("'", "''") & "' " & additionalOperators & " "
                                End If

                            Next
                            ' Parentheses are stripped from the last connector before searching,
                            ' so the search finds only " AND " or " OR " and a closing ") " just
                            ' before it stays; e.g. "c='3' ) AND " becomes "c='3' )".
                            additionalOperators = additionalOperators.Replace(") ", "").Replace(" (", "")
                            comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf(" " + additionalOperators + " ")) & ";"
                        Next
                    End If
                End If

                ' Reset so the update groups start from the same default connector as the remove
                ' groups.
                additionalOperators = "AND"

                ' Update groups are positional: group n uses itemsToUpdateColumnNames(n) and
                ' itemsToUpdateNewValues(n) for its SET list and updateConditions(n) for its WHERE
                ' clause, so the three lists must match in order and length.
                If Not updateConditions Is Nothing Then
                    If updateConditions.Count > 0 Then
                        Dim conditionGroup As Integer = 0
                        For Each arrayOfConditions As selectCondition() In updateConditions
                            comando.CommandText += "UPDATE " + tableName + " SET "

                            'Collecting update data from itemsToUpdate
                            Dim updateColumnsNames() As String = itemsToUpdateColumnNames(conditionGroup)
                            ' newValues(k) belongs to the k-th name in updateColumnsNames.
                            Dim newValues() As Object = itemsToUpdateNewValues(conditionGroup)

                            Dim incrementor As Integer = 0
                            Dim col As sqlColumnProperties
                            ' Each name is looked up in columns ignoring case to find the type
                            ' that decides how its value is written.
                            For Each Colum As String In updateColumnsNames
                                col = Nothing
                                For Each column2 As sqlColumnProperties In columns
                                    If column2.name.ToLower = Colum.ToLower Then
                                        col = column2
                                        Exit For
                                    End If
                                Next

                                ' A name with no matching column ends the SET list at that point,
                                ' so the names after it are not written either.
                                If col Is Nothing Then
                                    Exit For
                                End If

                                Try
                                    ' A copy with the name bracketed is used for writing, leaving
                                    ' the entry in columns unchanged.
                                    col = New sqlColumnProperties("[" & col.name & "]", col.type, col.isPrimaryKey)

                                    Select Case col.type
                                        Case dbTypes.varchar
                                            comando.CommandText += col.name + " = '" & newValues(incrementor).ToString.Replace("'", "''") & "', " & vbNewLine
                                        Case dbTypes.varcharMax
                                            comando.CommandText += col.name + " = '" & newValues(incrementor).ToString.Replace("'", "''") & "', " & vbNewLine
                                        Case dbTypes.bool
                                            ' Boolean values are written as 1 or 0, matching the
                                            ' INTEGER column created for bool.
                                            If newValues(incrementor) Then
                                                comando.CommandText += col.name + " = 1," & vbNewLine
                                            Else
                                                comando.CommandText += col.name + " = 0," & vbNewLine
                                            End If
                                        Case dbTypes.int
                                            comando.CommandText += col.name + " = " + newValues(incrementor).ToString + ", " & vbNewLine
                                        Case dbTypes.long
                                            comando.CommandText += col.name + " = " + newValues(incrementor).ToString + ", " & vbNewLine
                                        Case dbTypes.serialized
                                            comando.CommandText += col.name + " = '" + serializer.objectToString(newValues(incrementor)).Replace("'", "''") + "', " & vbNewLine
                                        Case dbTypes.datetime
                                            comando.CommandText += String.Concat(col.name, " = ", formatDateToUNIXtimestamp(CDate(newValues(incrementor))).ToString(), ", " & vbNewLine)
                                        Case dbTypes.encrypted
                                            comando.CommandText += col.name + " = '" + Encrypt.EncryptText(serializer.objectToString(newValues(incrementor))).Replace("'", "''") + "', " & vbNewLine
                                        Case dbTypes.float
                                            ' Replacing "," with "." gives SQL a decimal point
                                            ' even when the current culture formats numbers with a
                                            ' decimal comma, e.g. 3,5 becomes 3.5.
                                            comando.CommandText += col.name + " = " + newValues(incrementor).ToString.Replace(",", ".") + ", " & vbNewLine
                                    End Select

                                    ' incrementor advances only after a value is written, keeping
                                    ' it aligned with the name's position in updateColumnsNames.
                                    incrementor += 1

                                Catch ex As Exception
                                    ' Any error while building a SET term, such as no value at
                                    ' that index, is replaced by this generic exception, which the
                                    ' outer Catch reports as a failed result.
                                    Throw New Exception("Error collectingUpdatedata")
                                End Try


                            Next

                            ' Drops the comma after the last SET term before the WHERE clause is
                            ' added.
                            comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf(",")) & " WHERE "
                            ' The WHERE clause follows the same operator, parenthesis, value and
                            ' trimming rules as the remove groups above.
                            For Each condition As selectCondition In arrayOfConditions

                                Dim queryCharacter As String = "="

                                Select Case condition.operatorToUse
                                    Case selectCondition.operatorEnum.equals
                                        queryCharacter = "="
                                    Case selectCondition.operatorEnum.greaterThan
                                        queryCharacter = ">"
                                    Case selectCondition.operatorEnum.smallerThan
                                        queryCharacter = "<"
                                    Case selectCondition.operatorEnum.endsWith
                                        queryCharacter = " LIKE"
                                        condition.conditionString = "%" & condition.conditionString
                                    Case selectCondition.operatorEnum.beginsWith
                                        queryCharacter = " LIKE"
                                        condition.conditionString += "%"
                                    Case selectCondition.operatorEnum.contains
                                        queryCharacter = " LIKE"
                                        condition.conditionString = "%" & condition.conditionString & "%"
                                End Select

                                If condition.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
                                    additionalOperators = "AND"
                                Else
                                    additionalOperators = "OR"
                                End If


                                If condition.beginsParenthesis Then
                                    additionalOperators += " ("
                                End If

                                If condition.endsParenthesis Then
                                    additionalOperators = ") " & additionalOperators
                                End If

                                If Not condition.conditionString = "" Then
                                    comando.CommandText += condition.name & queryCharacter & "'" & condition.conditionString.Replace("'", "''") & "' " & additionalOperators & " "
                                ElseIf Not condition.conditionInt = Int32.MinValue Then
                                    comando.CommandText += condition.name & queryCharacter & condition.conditionInt.ToString & " " & additionalOperators & " "
                                ElseIf Not condition.conditionDate = Nothing Then
                                    comando.CommandText += String.Concat(condition.name & queryCharacter, formatDateToUNIXtimestamp(condition.conditionDate).ToString(), " ", additionalOperators, " ")
                                ElseIf Not condition.conditionSerielizedObject = Nothing Then
                                    comando.CommandText += condition.name & queryCharacter & "'" & condition.conditionSerielizedObject.Replace("'", "''") & "' " & additionalOperators & " "
                                ElseIf Not condition.conditionEncryptedObject = Nothing Then
                                    comando.CommandText += condition.name & queryCharacter & "'" & condition.conditionEncryptedObject.Replace("'", "''") & "' " & additionalOperators & " "
                                End If

                            Next
                            additionalOperators = additionalOperators.Replace(") ", "").Replace(" (", "")
                            comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf(" " + additionalOperators + " ")) & ";"

                            ' Moves on to the next set of column names and values for the next
                            ' update group.
                            conditionGroup += 1
                        Next
                    End If
                End If

                ' Each item becomes one INSERT; autoIncrement columns are left out of both the
                ' column list and the values, so SQLite assigns them.
                For Each itemToAdd As Object In itemsToAdd
                    comando.CommandText += "INSERT INTO " + tableName & "("
                    For Each col As sqlColumnProperties In columns
                        If Not col.autoIncrement Then
                            comando.CommandText += col.name & ","
                        End If
                    Next
                    ' Drops the trailing comma of the column list; the values list gets the same
                    ' treatment before ");".
                    comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf(",")) & ") VALUES("
                    For Each col As sqlColumnProperties In columns
                        If Not col.autoIncrement Then
                            Select Case col.type
                                Case dbTypes.varchar
                                    ' Values are read from the item's property named like the
                                    ' column and written with the same conversions used for delete
                                    ' and update, so the stored forms agree across all three.
                                    comando.CommandText += "'" & CallByName(itemToAdd, col.name, CallType.Get).ToString.Replace("'", "''") & "'," & vbNewLine
                                Case dbTypes.varcharMax
                                    comando.CommandText += "'" & CallByName(itemToAdd, col.name, CallType.Get).ToString.Replace("'", "''") & "'," & vbNewLine
                                Case dbTypes.bool
                                    If CallByName(itemToAdd, col.name, CallType.Get) Then
                                        comando.CommandText += "1," & vbNewLine
                                    Else
                                        comando.CommandText += "0," & vbNewLine
                                    End If
                                Case dbTypes.int
                                    comando.CommandText += CallByName(itemToAdd, col.name, CallType.Get).ToString + "," & vbNewLine
                                Case dbTypes.long
                                    comando.CommandText += CallByName(itemToAdd, col.name, CallType.Get).ToString + "," & vbNewLine
                                Case dbTypes.serialized
                                    comando.CommandText += "'" + serializer.objectToString(CallByName(itemToAdd, col.name, CallType.Get)).ToString.Replace("'", "''") + "'," & vbNewLine
                                Case dbTypes.datetime
                                    comando.CommandText += formatDateToUNIXtimestamp(CDate(CallByName(itemToAdd, col.name, CallType.Get))).ToString + "," & vbNewLine
                                Case dbTypes.encrypted
                                    comando.CommandText += "'" + Encrypt.EncryptText(serializer.objectToString(CallByName(itemToAdd, col.name, CallType.Get))).Replace("'", "''") + "'," & vbNewLine
                                Case dbTypes.float
                                    comando.CommandText += CallByName(itemToAdd, col.name, CallType.Get).ToString.Replace(",", ".") + "," & vbNewLine
                            End Select
                        End If
                    Next
                    comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf(",")) & ");"
                Next
                ' Runs everything built above in one call; if any statement fails, the Catch below
                ' logs the exception and the full text.
                comando.ExecuteNonQuery()
                Return New DALOperationResult(True, "")
            End Using
        Catch ex As Exception
            ' Logging the exception and then the command text keeps the failing batch visible in
            ' the log.
            log.Anotacion(ex)
            ' This inner Try covers the case where comando is still Nothing because opening the
            ' connection failed.
            Try
                log.Anotacion(comando.CommandText)
            Catch ex2 As Exception

            End Try
            Return New DALOperationResult(False, ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Opens the database, creating the file if needed, and runs "Select 1"; nothing is caught
    ''' here, so the caller sees any failure as an exception.
    ''' </summary>
    Overrides Sub testConnection(ByVal timeoutInSeconds As Integer)
        Using connection As DbConnection = getSqlConnection()
            Dim command As DbCommand = getSqlCommandObject(connection)
            command.CommandText = "Select 1"

            command.ExecuteScalar()
        End Using
    End Sub

    ''' <summary>
    ''' Runs any query text and returns its rows; on error it logs and returns an empty table, so an
    ''' error and a query with no rows look the same to the caller.
    ''' </summary>
    Overrides Function rawSQL(ByVal query As String) As DataTable
        Try
            Using connection As DbConnection = getSqlConnection()
                Dim command As DbCommand = getSqlCommandObject(connection)
                command.CommandText = query

                Dim myReader As DbDataReader = command.ExecuteReader()
                Dim dt As New DataTable

                ' DataTable.Load reads the whole result before the Using block closes the
                ' connection, so the returned table needs no open connection.
                dt.Load(myReader)

                Return dt
            End Using
        Catch ex As Exception
            log.Anotacion(ex)
            Return New DataTable
        End Try
    End Function

    ''' <summary>
    ''' Inserts one row whose values come as a list aligned by position with columns, unlike insert,
    ''' which reads properties of objects. autoIncrement columns are skipped but still take a
    ''' position, so itemsToAdd needs an entry there; e.g. columns Id (autoIncrement), Name, Age
    ''' with values {0, "Ann", 30} give INSERT INTO [T]([Name],[Age]) VALUES('Ann', 30), apart from
    ''' line breaks.
    ''' </summary>
    Function insertSingleRow(ByVal tableName As String, ByVal itemsToAdd As List(Of Object), ByVal columns As List(Of sqlColumnProperties)) As DALOperationResult
        tableName = "[" & tableName & "]"
        Dim comando As DbCommand = Nothing
        Try

            Using connection As DbConnection = getSqlConnection()
                comando = getSqlCommandObject(connection)
                comando.CommandText = ""
                comando.CommandText += "INSERT INTO " + tableName & "("
                For Each col As sqlColumnProperties In columns
                    If Not col.autoIncrement Then
                        ' Column names are bracketed here, while insert writes them bare.
                        comando.CommandText += "[" & col.name & "],"
                    End If
                Next
                comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf(",")) & ") VALUES("
                Dim i As Integer = 0
                For Each col As sqlColumnProperties In columns
                    ' Advancing i before skipping keeps i equal to the column's position in
                    ' columns.
                    If col.autoIncrement Then i += 1 : Continue For
                    Select Case col.type
                        Case dbTypes.varchar
                            ' CType converts the value to the column's type, so a value that
                            ' cannot be converted throws and is reported as a failed result.
                            Dim tempStrng As String = CType(itemsToAdd.Item(i), String)
                            comando.CommandText += "'" & Replace(tempStrng, "'", "''") & "'," & vbNewLine
                        Case dbTypes.varcharMax
                            Dim tempStrng As String = CType(itemsToAdd.Item(i), String)
                            comando.CommandText += "'" & Replace(tempStrng, "'", "''") & "'," & vbNewLine
                        Case dbTypes.bool
                            If CType(itemsToAdd.Item(i), Boolean) Then
                                comando.CommandText += "1," & vbNewLine
                            Else
                                comando.CommandText += "0," & vbNewLine
                            End If
                        Case dbTypes.int
                            Dim tempInt As Integer = CType(itemsToAdd.Item(i), Integer)
                            comando.CommandText += tempInt.ToString & "," & vbNewLine
                        Case dbTypes.long
                            Dim tempLong As Long = CType(itemsToAdd.Item(i), Long)
                            comando.CommandText += tempLong.ToString & "," & vbNewLine
                        Case dbTypes.datetime
                            Dim tempDate As Date = CType(itemsToAdd.Item(i), Date)
                            comando.CommandText += formatDateToUNIXtimestamp(tempDate).ToString & "," & vbNewLine
                        ' These three types are written through columnValueParameter, which
                        ' receives the command and index i; the text it returns is placed in the
                        ' VALUES list.
                        Case dbTypes.serialized, dbTypes.encrypted, dbTypes.float
                            comando.CommandText += columnValueParameter(comando, i, itemsToAdd.Item(i), col.type) & "," & vbNewLine
                    End Select
                    i += 1
                Next
                ' Drops the trailing comma and closes the VALUES list; no semicolon is added
                ' because the statement runs alone.
                comando.CommandText = comando.CommandText.Substring(0, comando.CommandText.LastIndexOf(",")) & ")"

                comando.ExecuteNonQuery()

            End Using
            Return New DALOperationResult(True, "")
        Catch ex As Exception
            Return New DALOperationResult(False, ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Overload taking a sort or top-results clause; both overloads share obtainListResults.
    ''' </summary>
    Overrides Function getList(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal topResults As sortResultsCondition, ByVal ParamArray conditions() As selectCondition) As Collections.Generic.List(Of Object)
        Return obtainListResults(tableName, columns, objectType, topResults, conditions)
    End Function

    ''' <summary>
    ''' Same query with no ordering clause, passing Nothing for topResults.
    ''' </summary>
    Overrides Function getList(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal ParamArray conditions() As selectCondition) As Collections.Generic.List(Of Object)
        Return obtainListResults(tableName, columns, objectType, Nothing, conditions)
    End Function

    ''' <summary>
    ''' Builds a SELECT * for the table, adds a WHERE clause from the conditions and an ordering
    ''' clause from topResults, then creates one objectType instance per row and fills its
    ''' properties by column name. Any error while building, opening or reading logs the exception
    ''' and returns an empty list.
    ''' </summary>
    Private Function obtainListResults(ByVal tableName As String, ByVal columns As List(Of sqlColumnProperties), ByVal objectType As Type, ByVal topResults As sortResultsCondition, ByVal ParamArray conditions() As selectCondition) As Collections.Generic.List(Of Object)
        Try
            Dim items As New List(Of Object)

            Using connection As DbConnection = getSqlConnection()

                Dim command As DbCommand = getSqlCommandObject(connection)


                command.CommandText = ""

                command.CommandText += "SELECT * FROM [" & tableName & "] "

                ' With no conditions the WHERE keyword is left out entirely, so an empty
                ' ParamArray returns every row.
                If conditions.Length > 0 Then

                    command.CommandText += "WHERE "
                    Dim additionalOperators As String = "AND"


                    For Each condition As selectCondition In conditions

                        Dim queryCharacter As String = "="

                        Select Case condition.operatorToUse
                            Case selectCondition.operatorEnum.equals
                                queryCharacter = "="
                            Case selectCondition.operatorEnum.greaterThan
                                queryCharacter = ">"
                            Case selectCondition.operatorEnum.smallerThan
                                queryCharacter = "<"
                            ' SQLite has no accent-insensitive collation; its LIKE ignores the case of ASCII letters.
                            Case selectCondition.operatorEnum.beginsWith
                                ' Here LIKE has spaces on both sides; the wildcard placement
                                ' matches the condition builders in insert.
                                queryCharacter = " LIKE "
                                condition.conditionString += "%"
                            Case selectCondition.operatorEnum.endsWith
                                queryCharacter = " LIKE "
                                condition.conditionString = "%" & condition.conditionString
                            Case selectCondition.operatorEnum.contains
                                queryCharacter = " LIKE "
                                condition.conditionString = "%" & condition.conditionString & "%"
                        End Select

                        If condition.ANDorOR = selectCondition.AndOrOrenum.ANDvalue Then
                            additionalOperators = "AND"
                        Else
                            additionalOperators = "OR"
                        End If


                        If condition.beginsParenthesis Then
                            additionalOperators += " ("
                        End If

                        If condition.endsParenthesis Then
                            additionalOperators = ") " & additionalOperators
                        End If

                        ' Value choice and quoting follow the same order as in insert: text first,
                        ' then an int other than the sentinel, then a date, then serialized, then
                        ' encrypted.
                        If Not condition.conditionString = "" Then
                            command.CommandText += condition.name & queryCharacter & "'" & condition.conditionString.Replace("'", "''") & "' " & additionalOperators & " "
                        ElseIf Not condition.conditionInt = Int32.MinValue Then
                            command.CommandText += condition.name & queryCharacter & condition.conditionInt.ToString & " " & additionalOperators & " "
                        ElseIf Not condition.conditionDate = Nothing Then
                            command.CommandText += condition.name & queryCharacter & formatDateToUNIXtimestamp(condition.conditionDate).ToString() & " " & additionalOperators & " "
                        ElseIf Not condition.conditionSerielizedObject = Nothing Then
                            command.CommandText += condition.name & queryCharacter & "'" & condition.conditionSerielizedObject.Replace("'", "''") & "' " & additionalOperators & " "
                        ElseIf Not condition.conditionEncryptedObject = Nothing Then
                            command.CommandText += condition.name & queryCharacter & "'" & condition.conditionEncryptedObject.Replace("'", "''") & "' " & additionalOperators & " "
                        End If

                    Next

                    Dim topResult As String = ""

                    ' orderString is asked for SQLite syntax; its text goes after the conditions,
                    ' separated by a space.
                    If Not topResults Is Nothing Then
                        topResult = topResults.orderString(sortResultsCondition.dbTypeEnum.SQLite)
                    End If

                    additionalOperators = additionalOperators.Replace(") ", "").Replace(" (", "")
                    ' Trims the final connector as in insert, then appends the ordering text; e.g.
                    ' "Age>30 AND " with ordering text X becomes "Age>30 X".
                    command.CommandText = command.CommandText.Substring(0, command.CommandText.LastIndexOf(" " + additionalOperators + " ")) & " " & topResult
                Else

                    Dim topResult As String = ""

                    If Not topResults Is Nothing Then
                        topResult = topResults.orderString(sortResultsCondition.dbTypeEnum.SQLite)
                    End If

                    ' The FROM clause already ends with a space, so the ordering text can be
                    ' appended directly.
                    command.CommandText += topResult
                End If

                Dim myReader As DbDataReader = command.ExecuteReader()


                While myReader.Read()

                    ' Activator.CreateInstance needs objectType to have a public parameterless
                    ' constructor.
                    Dim Data As Object = Activator.CreateInstance(objectType)

                    ' Only the listed columns are copied, each into the property of the same name;
                    ' every property set sits in an empty Try, so a value that cannot be assigned
                    ' leaves that property at its default while the row is still added.
                    For Each col As sqlColumnProperties In columns

                        Select Case col.type
                            Case dbTypes.serialized

                                ' The column is read outside the Try, so a column name absent from
                                ' the result throws to the outer Catch and the whole call returns
                                ' an empty list.
                                If Not IsDBNull(myReader(col.name)) Then
                                    ' A null or empty stored string sets the property to ""
                                    ' instead of being deserialized.
                                    If Not myReader(col.name) = "" Then
                                        Try
                                            CallByName(Data, col.name, CallType.Set, serializer.stringToObject(myReader(col.name)))
                                        Catch ex2 As Exception

                                        End Try
                                    Else
                                        Try
                                            CallByName(Data, col.name, CallType.Set, "")
                                        Catch ex2 As Exception

                                        End Try
                                    End If
                                Else
                                    Try
                                        CallByName(Data, col.name, CallType.Set, "")
                                    Catch ex As Exception

                                    End Try
                                End If

                            Case dbTypes.encrypted


                                ' Emptiness is tested by comparing the serialized form of the
                                ' stored text with the serialized form of ""; an empty value sets
                                ' the property to "", otherwise the text is decrypted and then
                                ' deserialized, undoing the order insert used.
                                If Not serializer.objectToString(myReader(col.name).ToString).Equals(serializer.objectToString("")) Then
                                    Try
                                        CallByName(Data, col.name, CallType.Set, serializer.stringToObject(Encrypt.DecryptText(myReader(col.name))))
                                    Catch ex2 As Exception

                                    End Try
                                Else
                                    Try
                                        CallByName(Data, col.name, CallType.Set, "")
                                    Catch ex As Exception

                                    End Try
                                End If

                            ' Stored numbers are turned back into dates by dateFromUNIXtimestamp,
                            ' the counterpart of formatDateToUNIXtimestamp used on write.
                            Case dbTypes.datetime '' esto es horrible
                                Try
                                    CallByName(Data, col.name, CallType.Set, dateFromUNIXtimestamp(myReader(col.name)))
                                Catch ex As Exception

                                End Try
                            Case Else
                                Try
                                    ' Other types are assigned the raw reader value, with any
                                    ' conversion left to CallByName.
                                    CallByName(Data, col.name, CallType.Set, myReader(col.name))
                                Catch ex As Exception

                                End Try
                        End Select

                    Next
                    ' Items keep the order in which the reader returns rows, which only an
                    ' ordering clause from topResults fixes.
                    items.Add(Data)
                End While

                Return items
            End Using

        Catch ex As Exception
            log.Anotacion(ex)
            Return New List(Of Object)
        End Try
    End Function

    ''' <summary>
    ''' Returns the table's row count; errors such as a missing table are not caught, so they reach
    ''' the caller as exceptions. SQLite returns count(*) as a 64-bit integer, which fits the Long
    ''' result.
    ''' </summary>
    Overrides Function count(tablename As String) As Long
        Using connection As DbConnection = getSqlConnection()
            Dim command As DbCommand = getSqlCommandObject(connection)
            command.CommandText += "SELECT count(*) FROM [" & tablename & "] "
            Return command.ExecuteScalar()
        End Using
    End Function

#Region "HASH"
    ''' <summary>
    ''' Returns a new GUID as 32 hexadecimal digits with no hyphens or braces, as format "N"
    ''' produces.
    ''' </summary>
    Private Function GenerateToken() As String
        Return Guid.NewGuid.ToString("N")
    End Function
#End Region


End Class
