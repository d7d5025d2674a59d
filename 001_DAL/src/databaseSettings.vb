' Stores and loads connection settings as an encrypted, newline-separated payload written to three
' identical files (dalconfig.txt, dalconfig2.txt and dalconfig3.txt) in a settings folder. The two
' saveConnectionSettings overloads build that payload and write it. The constructor finds the
' folder, reads the first copy that decrypts and fills the public properties by line position, so
' the line order written by the savers and read by the constructor must stay in step.
' connectionString and its two shorthands turn those properties into a provider-specific
' connection string. testConnection loads the settings, picks a DAL implementation by
' DATABASE_TYPE and runs its test.
Imports System.IO

Public Class databaseSettings

    Private _storedSettings As Dictionary(Of String, String)
    Private ReadOnly Property storedSettings As Dictionary(Of String, String)
        Get
            Return _storedSettings
        End Get
    End Property

#Region "new"

    ''' <summary>
    ''' Saves a ready-made connection string as a two-line payload: the CustomConnectionString type
    ''' code 3, then the string itself, which the constructor reads back as entries 0 and 1. With no
    ''' directory given, it writes under LocalApplicationData\ProductName, which is the
    ''' constructor's fallback search place.
    ''' </summary>
    Public Shared Sub saveConnectionSettings(ByVal pCustomConnectionString As String, Optional ByVal connectionSettingsDirectoryPath As String = "")
        Dim MustSave As String = ""
        MustSave += "3" + vbNewLine
        MustSave += pCustomConnectionString

        MustSave = Encrypt.EncryptText(MustSave)

        If connectionSettingsDirectoryPath = "" Then
            connectionSettingsDirectoryPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\" + My.Application.Info.ProductName
        End If

        ' A trailing backslash is added so that the file names below can be appended directly,
        ' e.g. C:\cfg becomes C:\cfg\dalconfig.txt.
        If Not connectionSettingsDirectoryPath.EndsWith("\") Then connectionSettingsDirectoryPath += "\"

        If Not Directory.Exists(connectionSettingsDirectoryPath) Then
            Directory.CreateDirectory(connectionSettingsDirectoryPath)
        End If

        Dim location As String = connectionSettingsDirectoryPath + "dalconfig.txt"
        Dim location2 As String = connectionSettingsDirectoryPath + "dalconfig2.txt"
        Dim location3 As String = connectionSettingsDirectoryPath + "dalconfig3.txt"

        Try
            ' The same payload goes to three files, written in this order. If a write throws, the
            ' later copies are skipped and the exception reaches the caller.
            File.WriteAllText(location, MustSave)
            File.WriteAllText(location2, MustSave)
            File.WriteAllText(location3, MustSave)
            connectionSettingsDirectoryPath = location
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Saves the full field set as eleven lines whose positions the constructor reads as indexes 0
    ''' to 10, so adding, removing or reordering a line here needs the same change there. Each line
    ''' ends with a newline, so splitting in the constructor also yields a trailing empty entry.
    ''' </summary>
    Public Shared Sub saveConnectionSettings(ByVal pDATABASE_TYPE As SQLType, ByVal pDATABASE_NAME As String, ByVal pSQLiteDatabasePath As String, ByVal pDEPLOYMENT_SERVER_NAME As String, ByVal pDEPLOYMENT_SERVER_SA As String, ByVal pDEPLOYMENT_SERVER_PASSWORD As String, ByVal pDEBUG_SERVER_NAME As String, ByVal pDEBUG_SERVER_SA As String, ByVal pDEBUG_SERVER_PASSWORD As String, Optional ByVal connectionSettingsDirectoryPath As String = "", Optional ByVal pENCRYPT As Boolean = True, Optional ByVal pTRUSTSERVERCERTIFICATE As Boolean = False)

        Dim MustSave As String = ""
        ' The enum is written as its number, e.g. SQLType.SQLite becomes 1, and the constructor
        ' converts that text back.
        MustSave += CInt(pDATABASE_TYPE).ToString + vbNewLine
        MustSave += pDATABASE_NAME + vbNewLine
        MustSave += pSQLiteDatabasePath + vbNewLine
        MustSave += pDEPLOYMENT_SERVER_NAME + vbNewLine
        MustSave += pDEPLOYMENT_SERVER_SA + vbNewLine
        MustSave += pDEPLOYMENT_SERVER_PASSWORD + vbNewLine
        MustSave += pDEBUG_SERVER_NAME + vbNewLine
        MustSave += pDEBUG_SERVER_SA + vbNewLine
        MustSave += pDEBUG_SERVER_PASSWORD + vbNewLine
        ' Boolean.ToString writes True or False, and connectionString pastes these texts unchanged
        ' into the Encrypt= and TrustServerCertificate= parts of the SQL Server string.
        MustSave += pENCRYPT.ToString + vbNewLine
        MustSave += pTRUSTSERVERCERTIFICATE.ToString + vbNewLine

        MustSave = Encrypt.EncryptText(MustSave)

        If connectionSettingsDirectoryPath = "" Then
            ' With no directory given, Azure settings go next to the application, which is the
            ' constructor's first search place. Other types go under
            ' LocalApplicationData\ProductName, its fallback.
            If pDATABASE_TYPE = SQLType.Azure Then
                connectionSettingsDirectoryPath = My.Application.Info.DirectoryPath
            Else
                connectionSettingsDirectoryPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\" + My.Application.Info.ProductName
            End If

        End If

        If Not connectionSettingsDirectoryPath.EndsWith("\") Then connectionSettingsDirectoryPath += "\"

        If Not Directory.Exists(connectionSettingsDirectoryPath) Then
            Directory.CreateDirectory(connectionSettingsDirectoryPath)
        End If
        Dim location As String = connectionSettingsDirectoryPath + "dalconfig.txt"
        Dim location2 As String = connectionSettingsDirectoryPath + "dalconfig2.txt"
        Dim location3 As String = connectionSettingsDirectoryPath + "dalconfig3.txt"
        Try
            File.WriteAllText(location, MustSave)
            File.WriteAllText(location2, MustSave)
            File.WriteAllText(location3, MustSave)
            connectionSettingsDirectoryPath = location
        Catch ex As Exception
            ' Settings that were not written are the caller's to know of.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the chosen DAL's testConnection completes without throwing, and returns
    ''' False with the exception in exc when it throws. The settings are loaded before the Try, so a
    ''' missing or unreadable settings file throws to the caller instead of returning False.
    ''' </summary>
    Public Shared Function testConnection(ByVal timeoutInSeconds As Integer, Optional ByVal databaseConfigurationFolderPath As String = "", Optional ByRef exc As Exception = Nothing) As Boolean
        Dim cs As databaseSettings = New databaseSettings(databaseConfigurationFolderPath)
        Dim db As DAL
        Select Case cs.DATABASE_TYPE
            Case databaseSettings.SQLType.SQLServer
                db = New DALServer("", databaseConfigurationFolderPath)
            Case databaseSettings.SQLType.SQLite
                db = New DALite(databaseConfigurationFolderPath)
            Case databaseSettings.SQLType.Azure
                db = New DALAzure("", databaseConfigurationFolderPath)
            ' A raw connection string is handled by the SQL Server implementation.
            Case databaseSettings.SQLType.CustomConnectionString
                db = New DALServer("", databaseConfigurationFolderPath)
            ' An unknown type code returns False and leaves exc as it was.
            Case Else
                Return False
        End Select
        Try
            db.testConnection(timeoutInSeconds)
            Return True
        Catch ex As Exception
            exc = ex
            Return False
        End Try
    End Function

    Public Shared Function getConnectionSettings(Optional ByVal connectionSettingsDirectoryPath = "") As databaseSettings
        Return New databaseSettings(connectionSettingsDirectoryPath)
    End Function

    ''' <summary>
    ''' Looks for dalconfig.txt first in the given folder, or in the application folder when the
    ''' argument is empty, and then under LocalApplicationData\ProductName. If neither has it, an
    ''' exception naming the second path is thrown. Only the first copy's presence is checked.
    ''' </summary>
    Public Sub New(ByVal connectionSettingsDirectoryPath As String)
        If connectionSettingsDirectoryPath = "" Then
            connectionSettingsDirectoryPath = My.Application.Info.DirectoryPath
        End If
        If Not connectionSettingsDirectoryPath.EndsWith("\") Then connectionSettingsDirectoryPath += "\"
        If Not File.Exists(connectionSettingsDirectoryPath + "dalconfig.txt") Then
            connectionSettingsDirectoryPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\" + My.Application.Info.ProductName + "\"
            If Not File.Exists(connectionSettingsDirectoryPath + "dalconfig.txt") Then
                Throw New Exception("No existe el fichero " + connectionSettingsDirectoryPath + "dalconfig.txt")
            End If
        End If
        Dim all As String = ""
        ' The three copies are tried in order, moving to the next when reading or decrypting one
        ' throws. If the third also fails, its exception propagates.
        Try
            all = Encrypt.DecryptText(File.ReadAllText(connectionSettingsDirectoryPath + "dalconfig.txt"))
        Catch ex As Exception
            Try
                all = Encrypt.DecryptText(File.ReadAllText(connectionSettingsDirectoryPath + "dalconfig2.txt"))
            Catch ex2 As Exception
                all = Encrypt.DecryptText(File.ReadAllText(connectionSettingsDirectoryPath + "dalconfig3.txt"))
            End Try
        End Try

        ' Fields are taken by position, and each is trimmed so that whitespace or leftover
        ' line-break characters from the split do not end up in the values.
        Dim allSettings As String() = all.Split(vbNewLine)

        ' The text is converted to the enum by its number, e.g. 3 gives CustomConnectionString.
        ' Non-numeric text makes the conversion throw.
        DATABASE_TYPE = allSettings(0).Trim

        ' A custom-string file holds only the type and the string, so only index 1 is read and the
        ' other properties stay Nothing. Every other type needs all eleven lines, or the indexing
        ' throws IndexOutOfRangeException.
        If DATABASE_TYPE = SQLType.CustomConnectionString Then
            RAW_CONNECTION_STRING = allSettings(1).Trim
        Else
            DATABASE_NAME = allSettings(1).Trim
            sqlLiteDatabasePath = allSettings(2).Trim
            DEPLOYMENT_SERVER_NAME = allSettings(3).Trim
            DEPLOYMENT_SERVER_SA = allSettings(4).Trim
            DEPLOYMENT_SERVER_PASSWORD = allSettings(5).Trim
            DEBUG_SERVER_NAME = allSettings(6).Trim
            DEBUG_SERVER_SA = allSettings(7).Trim
            DEBUG_SERVER_PASSWORD = allSettings(8).Trim
            ENCRYPT_CONNECTION = allSettings(9).Trim
            TRUSTSERVERCERTIFICATE = allSettings(10).Trim
        End If


    End Sub

    Public Enum SQLType
        CustomConnectionString = 3
        Azure = 2
        SQLite = 1
        SQLServer = 0
    End Enum

    Public Property DATABASE_TYPE As SQLType
    Public Property DATABASE_NAME As String
    Public Property ENCRYPT_CONNECTION As String
    Public Property TRUSTSERVERCERTIFICATE As String

    Public Property DEPLOYMENT_SERVER_NAME As String
    Public Property DEPLOYMENT_SERVER_SA As String
    Public Property DEPLOYMENT_SERVER_PASSWORD As String
    Public Property DEBUG_SERVER_NAME As String
    Public Property DEBUG_SERVER_SA As String
    Public Property DEBUG_SERVER_PASSWORD As String
    Public Property sqlLiteDatabasePath As String
    Public ReadOnly Property secret As String = Encrypt.EncryptText("YOUR_SECRET_HERE")
    Public Property RAW_CONNECTION_STRING As String

#End Region

    Public Shared Sub deleteAllSettings()

    End Sub

    ''' <summary>
    ''' Fixed to production, so connectionString builds from the DEPLOYMENT_* values.
    ''' </summary>
    Private Shared ReadOnly Property deploymentMode As deploymentModeValue
        Get
            Return deploymentModeValue.production
        End Get
    End Property

    Public Enum deploymentModeValue
        debug
        production
    End Enum

    ''' <summary>
    ''' Same as connectionString but targeting the master database. For a custom string, the raw
    ''' string is returned unchanged and the database name plays no part.
    ''' </summary>
    Public ReadOnly Property masterConnectionString(Optional ByVal connectionTimeoutInSeconds As Integer = 30) As String
        Get
            Return connectionString("master", connectionTimeoutInSeconds)
        End Get
    End Property

    Public ReadOnly Property defaultConnectionString(Optional ByVal connectionTimeoutInSeconds As Integer = 30) As String
        Get
            Return connectionString(DATABASE_NAME, connectionTimeoutInSeconds)
        End Get
    End Property

    ''' <summary>
    ''' Builds the string for dbName from the loaded fields. Example for SQLServer with server srv,
    ''' user u, password p, dbName Sales, timeout 30, Encrypt True and TrustServerCertificate False
    ''' gives Server=srv;Uid=u;Pwd=p;Integrated Security = false;initial catalog=Sales;Connection
    ''' Timeout=30;Encrypt=True;TrustServerCertificate=False.
    ''' </summary>
    Public ReadOnly Property connectionString(ByVal dbName As String, Optional ByVal connectionTimeoutInSeconds As Integer = 30) As String
        Get
            Select Case DATABASE_TYPE
                Case SQLType.SQLServer
                    Select Case deploymentMode
                        Case deploymentModeValue.production
                            Return "Server=" + DEPLOYMENT_SERVER_NAME + ";Uid=" + DEPLOYMENT_SERVER_SA + ";Pwd=" + DEPLOYMENT_SERVER_PASSWORD + ";Integrated Security = false;initial catalog=" + dbName + ";Connection Timeout=" + connectionTimeoutInSeconds.ToString + ";Encrypt=" + ENCRYPT_CONNECTION + ";TrustServerCertificate=" + TRUSTSERVERCERTIFICATE
                        Case Else
                            Return "Server=" + DEBUG_SERVER_NAME + ";Uid=" + DEBUG_SERVER_SA + ";Pwd=" + DEBUG_SERVER_PASSWORD + ";Integrated Security = false;initial catalog=" + dbName + ";Connection Timeout=" + connectionTimeoutInSeconds.ToString + ";Encrypt=" + ENCRYPT_CONNECTION + ";TrustServerCertificate=" + TRUSTSERVERCERTIFICATE
                    End Select
                ' Azure always uses TCP port 1433 and fixes Encrypt=True and
                ' TrustServerCertificate=False, so the two stored flags are not used.
                Case SQLType.Azure


                    Select Case deploymentMode
                        Case deploymentModeValue.production
                            Return "Server=tcp:" + DEPLOYMENT_SERVER_NAME + ",1433;Initial Catalog=" + dbName + ";Persist Security Info=False;User ID=" + DEPLOYMENT_SERVER_SA + ";Password=" + DEPLOYMENT_SERVER_PASSWORD + ";MultipleActiveResultSets=False;Encrypt=True;TrustServerCertificate=False;Connection Timeout=" + connectionTimeoutInSeconds.ToString + ";"
                        Case Else
                            Return "Server=tcp:" + DEBUG_SERVER_NAME + ",1433;Initial Catalog=" + dbName + ";Persist Security Info=False;User ID=" + DEBUG_SERVER_SA + ";Password=" + DEBUG_SERVER_PASSWORD + ";MultipleActiveResultSets=False;Encrypt=True;TrustServerCertificate=False;Connection Timeout=" + connectionTimeoutInSeconds.ToString + ";"
                    End Select
                ' dbName and the timeout do not apply here, and the stored string is returned as
                ' it was saved.
                Case SQLType.CustomConnectionString
                    Return RAW_CONNECTION_STRING
                ' SQLite, and any other type code, ends here. The path is wrapped in double quotes
                ' so that spaces in it are kept, and the string requests foreign-key enforcement
                ' and WAL journaling.
                Case Else
                    Return "Data Source=" + Chr(34) + sqlLiteDatabasePath + Chr(34) + ";" + "foreign keys=true;" + "Connection Timeout=" + connectionTimeoutInSeconds.ToString + ";" + "journal_mode=WAL;"
            End Select
        End Get
    End Property

End Class
