' Gathers the signing service's fixed folders, database connection strings, date conversions and
' small persisted lookups behind shared members. Per-user values (token, user name) live in a
' store under local application data, while sign statuses and coordinates live in a machine-wide
' store under common application data. Each lookup member reads a whole dictionary from its store,
' changes it in memory and writes the whole dictionary back. The machine name alone picks
' production or debug, and debug yields empty connection strings.
Imports System.IO

Public Class localSettings

    ''' <summary>
    ''' Per-user store; only token, userName and deleteAllSettings touch it.
    ''' </summary>
    Shared settings As settingsHandler = settingsHandler.defaultInLocalApplicationData
    ''' <summary>
    ''' Machine-wide store holding the "signStatus" and "coordinates" dictionaries.
    ''' </summary>
    Shared commonsettings As settingsHandler = settingsHandler.defaultInCommonApplicationData
    Shared settingsetbox As settingsHandler = settingsHandler.defaultInCommonApplicationDataFromETBox("")

    Public Shared Property DATABASE_NAME_LOPD = "DSLopd"
    Public Shared Property DATABASE = "APIFirmas"

    Public Shared Sub deleteAllSettings()
        ' Clears only the per-user store, so sign statuses and coordinates in the machine-wide
        ' store survive.
        settings.deleteAllSettings()
    End Sub

    Public Shared ReadOnly Property pathForDSLopdDocumentsToSign(userCod As String) As String
        Get
            Return userFolder("C:\inetpub\wwwotros\portal.example\docs.portal.example\Ficheros\iPad\", userCod)
        End Get
    End Property

    Public Shared ReadOnly Property pathForSignatureImages() As String
        Get
            Return "C:\inetpub\wwwotros\API Firmas\auxiliar\imagenesFirma\"
        End Get
    End Property

    Public Shared ReadOnly Property tempPath() As String
        Get
            ' A fresh GUID is appended on every read, so two reads give two different paths;
            ' callers must keep the value they got. The folder is not created here.
            Return "C:\inetpub\wwwotros\API Firmas\auxiliar\temp\" & Guid.NewGuid.ToString()
        End Get
    End Property

    ''' <summary>The system temp folder, ending in a separator.</summary>
    Public Shared ReadOnly Property tempPathDirectory() As String
        Get
            Return Path.GetTempPath()
        End Get
    End Property

    Public Shared ReadOnly Property uploadPath() As String
        Get
            Dim dir = "C:\inetpub\wwwotros\API Firmas\auxiliar\upload\"
            ' Created on first read, so callers can write into the returned folder at once.
            If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            Return dir
        End Get
    End Property

    Public Shared ReadOnly Property userFilesPath(userCod As String) As String
        Get
            Dim dir = userFolder("C:\inetpub\wwwotros\API Firmas\auxiliar\files\", userCod)
            ' userFolder runs first, so an escaping user code throws before any directory is
            ' created.
            If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            Return dir
        End Get
    End Property

    ''' <summary>
    ''' Throws if userCod resolves outside baseDir, for example "..\x". On success it returns the
    ''' joined path as built, with a trailing backslash, not the normalized one. The check reads
    ''' "\" as this system's separator.
    ''' </summary>
    Private Shared Function userFolder(baseDir As String, userCod As String) As String
        Dim dir = baseDir & userCod & "\"
        ' basePath keeps its trailing separator, so a sibling such as "C:\docsX\" does not pass as
        ' being inside "C:\docs\".
        Dim basePath = Path.GetFullPath(baseDir.Replace("\"c, Path.DirectorySeparatorChar))
        Dim fullPath = Path.GetFullPath(dir.Replace("\"c, Path.DirectorySeparatorChar))
        If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Invalid user code.", "userCod")
        End If
        Return dir
    End Function

    Public Shared Function UTCDateToDateObj(ByVal secondsSince1970 As String)
        Dim Unixbase As DateTime = New System.DateTime(1970, 1, 1, 0, 0, 0)
        ' An empty string skips the addition, and the result is then the epoch shifted by the
        ' local offset.
        If Not secondsSince1970 = "" Then
            ' Dots become commas before the implicit String-to-Double conversion, which uses the
            ' current culture. Under a culture with a comma decimal separator, "90.5" is read as
            ' 90.5 seconds.
            Unixbase = Unixbase.AddSeconds(secondsSince1970.Replace(".", ","))
        End If
        ' Adds the local UTC offset in effect now, so the result is shown in local time. At an
        ' offset of +1h, input "0" gives 1970-01-01 01:00:00.
        Unixbase = Unixbase.AddTicks(TimeZone.CurrentTimeZone.GetUtcOffset(Now).Ticks)
        Return Unixbase
    End Function

    Public Shared Function dateToUTC(ByVal ddate As System.DateTime) As Double
        Dim Unixbase As DateTime = New DateTime(1970, 1, 1, 0, 0, 0)
        ' The DateTime's Kind is ignored, so the difference is taken as given. For example,
        ' 1970-01-01 00:01:30 gives 90.
        Return ddate.Subtract(Unixbase).TotalSeconds
    End Function

    Public Enum deploymentModeValue
        debug
        production
    End Enum

    Private Shared ReadOnly Property deploymentMode() As deploymentModeValue
        Get
            ' The name is lowercased before comparing, so any casing of the production server's
            ' name selects production, and every other machine is debug.
            If My.Computer.Name.ToLower = "websvr-1" Then
                Return deploymentModeValue.production
            Else
                Return deploymentModeValue.debug
            End If
        End Get
    End Property

    Public Shared ReadOnly Property connectionStringLOPD() As String
        Get
            Select Case deploymentMode
                Case deploymentModeValue.debug
                    Return ""
                Case deploymentModeValue.production
                    Return "Server=WEBSVR-1;Uid=apiFirmas;Pwd=YOUR_PASSWORD;Integrated Security = true;initial catalog=" & DATABASE_NAME_LOPD
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property connectionStringApiFirmas As String
        Get
            Select Case deploymentMode
                Case deploymentModeValue.debug
                    Return ""
                Case deploymentModeValue.production
                    Return "Server=WEBSVR-1;Uid=apiFirmas;Pwd=YOUR_PASSWORD;Integrated Security = true;initial catalog=" & DATABASE
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public Shared ReadOnly Property signStatus(userId As String, documentName As String) As String
        Get
            ' The key is a plain concatenation: user "u1" and document "a.pdf" give "u1a.pdf".
            Dim cod = userId & documentName
            Dim li As Dictionary(Of String, String) = commonsettings.getValue("signStatus", Nothing)
            If li Is Nothing Then li = New Dictionary(Of String, String)
            If li.Keys.Contains(cod) Then Return li(cod)
            ' "none" stands for a pair that has no stored status.
            Return "none"
        End Get
    End Property

    Public Shared Sub addSignStatus(userId As String, documentName As String, status As String)
        Dim cod = userId & documentName
        Dim li As Dictionary(Of String, String) = commonsettings.getValue("signStatus", Nothing)
        If li Is Nothing Then li = New Dictionary(Of String, String)
        ' The first status stored for a key is kept, and later calls do not overwrite it. The
        ' dictionary is still written back on every call.
        If Not li.Keys.Contains(cod) Then li.Add(cod, status)
        commonsettings.setValue("signStatus", li)
    End Sub

    Public Shared Sub removeSignStatus(userId, documentName)
        ' The parameters are untyped, and + joins them into the same key form that signStatus and
        ' addSignStatus use.
        Dim cod As String = userId + documentName
        Dim li As Dictionary(Of String, String) = commonsettings.getValue("signStatus", Nothing)
        If li Is Nothing Then li = New Dictionary(Of String, String)
        ' Removing a missing key does nothing. The dictionary is written back anyway, so the store
        ' ends up holding an empty "signStatus" entry.
        li.Remove(cod)
        commonsettings.setValue("signStatus", li)
    End Sub

    Public Shared ReadOnly Property getStoredCoordinates(userId As String) As String
        Get
            Dim cod = userId
            Dim li As Dictionary(Of String, String) = commonsettings.getValue("coordinates", Nothing)
            If li Is Nothing Then li = New Dictionary(Of String, String)
            If li.Keys.Contains(cod) Then Return li(cod)
            ' An empty string means no coordinates are stored for this user.
            Return ""
        End Get
    End Property

    Public Shared Sub addCoordinate(userId As String, coordXYseparatedBycomma As String)
        Dim cod = userId
        Dim li As Dictionary(Of String, String) = commonsettings.getValue("coordinates", Nothing)
        If li Is Nothing Then li = New Dictionary(Of String, String)
        ' Unlike addSignStatus, an existing entry is replaced, so the latest coordinates always
        ' win.
        If li.Keys.Contains(cod) Then
            li.Remove(cod)
        End If : li.Add(cod, coordXYseparatedBycomma)
        commonsettings.setValue("coordinates", li)
    End Sub

    Public Shared Sub removeCoordinate(userId)
        Dim cod As String = userId
        Dim li As Dictionary(Of String, String) = commonsettings.getValue("coordinates", Nothing)
        If li Is Nothing Then li = New Dictionary(Of String, String)
        ' As with removeSignStatus, the dictionary is written back even when the key was absent.
        li.Remove(cod)
        commonsettings.setValue("coordinates", li)
    End Sub

    ''' <summary>Session token and mail of the signing client's user, kept in the per-user store.</summary>
    Public Shared Property token As String
        Get
            ' Reads an empty string when no token has been saved.
            Return settings.getValue("token", "")
        End Get
        Set(value As String)
            settings.setValue("token", value)
        End Set
    End Property

    Public Shared Property userName As String
        Get
            ' Kept in the per-user store beside token, and reads an empty string when unset.
            Return settings.getValue("userName", "")
        End Get
        Set(value As String)
            settings.setValue("userName", value)
        End Set
    End Property

    ''' <summary>free, fixed or debug: how the signature is placed in this run.</summary>
    Public Shared Property signatureMode As String = ""

End Class
