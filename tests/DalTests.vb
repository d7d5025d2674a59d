Imports DAL

<Serializable>
Public Class Row
    Property id As Integer
    Property name As String = ""
    Property notes As String = ""
    Property active As Boolean
    Property tags As List(Of String)
    Property secret As String = ""
    Property created As Date
    Property score As Double
    Property big As Long
End Class

''' <summary>A table with a column of every dbTypes kind, in the folder the test chose.</summary>
Public Class Rows
    Inherits persistentList

    Public Shared Property folder As String

    Public Overrides Function databaseConfigurationFolderPath() As String
        Return folder
    End Function

    Public Overrides Function getObjectType() As Type
        Return GetType(Row)
    End Function

    Public Overrides Function databaseTypesOfObjectProperties() As List(Of sqlColumnProperties)
        Return New List(Of sqlColumnProperties) From {
            New sqlColumnProperties("id", dbTypes.int, True),
            New sqlColumnProperties("name", dbTypes.varchar, False),
            New sqlColumnProperties("notes", dbTypes.varcharMax, False),
            New sqlColumnProperties("active", dbTypes.bool, False),
            New sqlColumnProperties("tags", dbTypes.serialized, False),
            New sqlColumnProperties("secret", dbTypes.encrypted, False),
            New sqlColumnProperties("created", dbTypes.datetime, False),
            New sqlColumnProperties("score", dbTypes.float, False),
            New sqlColumnProperties("big", dbTypes.long, False)}
    End Function
End Class

Public Class DalTests

    Private Shared Function row(name As String, active As Boolean, day As Integer, score As Double) As Row
        Return New Row With {.name = name, .notes = "nota de " & name, .active = active, .tags = New List(Of String) From {name, "x"},
                             .secret = "clave " & name, .created = New Date(2024, 1, day, 10, 30, 0), .score = score, .big = 5000000000L + day}
    End Function

    Private Shared Function names(rows As List(Of Object)) As String
        Return String.Join(",", rows.Cast(Of Row).Select(Function(r) r.name).OrderBy(Function(n) n))
    End Function

    <SQLiteFact>
    Sub PersistsATableOfObjectsOnSQLite()
        Rows.folder = newFolder()
        saveSQLiteSettings(Rows.folder)
        Dim table As New Rows
        table.add(row("ana", True, 1, 1.5))
        table.add(row("berta", False, 2, 2.5))
        Assert.True(table.synchronize(True).success)
        table.add(row("carla", True, 3, 3.5))
        table.add(row("dora", True, 4, 4.5))
        Assert.True(table.synchronize().success)
        Assert.Equal(4L, table.count)

        Dim ana As Row = table.list(New selectCondition("name", selectCondition.operatorEnum.equals, "ana")).Single
        Assert.Equal(New List(Of String) From {"ana", "x"}, ana.tags)
        Assert.Equal("clave ana", ana.secret)
        Assert.Equal(New Date(2024, 1, 1, 10, 30, 0), ana.created)
        Assert.Equal(1.5, ana.score)
        Assert.Equal(5000000001L, ana.big)
        Assert.True(ana.active)

        Dim sorted = table.list(New sortResultsCondition(2, "score", sortResultsCondition.orderWay.desc, 1))
        Assert.Equal({"carla", "berta"}, sorted.Cast(Of Row).Select(Function(r) r.name).ToArray)
        ' A count of zero means no limit.
        Assert.Equal(4, table.list(New sortResultsCondition(0, "score", sortResultsCondition.orderWay.asc)).Count)

        ' Two updates in one synchronize.
        table.update({"name"}, {"ana2"}, New selectCondition("id", selectCondition.operatorEnum.equals, ana.id))
        table.update({"name", "notes"}, {"berta2", "otra"}, New selectCondition("name", selectCondition.operatorEnum.equals, "berta"))
        Assert.True(table.synchronize().success)
        Assert.Equal("ana2,berta2,carla,dora", names(table.list()))

        ' A float column alone, then together with another row's update.
        Dim named = Function(n As String) CType(table.list(New selectCondition("name", selectCondition.operatorEnum.equals, n)).Single, Row)
        table.update({"score"}, {9.25}, New selectCondition("name", selectCondition.operatorEnum.equals, "ana2"))
        Assert.True(table.synchronize().success)
        Assert.Equal(9.25, named("ana2").score)
        table.update({"score"}, {8.5}, New selectCondition("name", selectCondition.operatorEnum.equals, "ana2"))
        table.update({"notes"}, {"tercera"}, New selectCondition("name", selectCondition.operatorEnum.equals, "berta2"))
        Assert.True(table.synchronize().success)
        Assert.Equal(8.5, named("ana2").score)
        Assert.Equal("nota de ana", named("ana2").notes)
        Assert.Equal("tercera", named("berta2").notes)

        table.remove(table.list(New selectCondition("name", selectCondition.operatorEnum.equals, "carla")).Single)
        table.remove(New selectCondition("name", selectCondition.operatorEnum.beginsWith, "do"))
        Assert.True(table.synchronize().success)
        Assert.Equal("ana2,berta2", names(table.list()))

        ' A row equal to a stored one is not added again.
        table.add(table.list(New selectCondition("name", selectCondition.operatorEnum.equals, "ana2")).Single, False)
        table.add(row("eva", True, 5, 5.5), False)
        table.synchronize()
        Assert.Equal("ana2,berta2,eva", names(table.list()))
    End Sub

    <SQLiteFact>
    Sub ConditionsOnEveryKindOfColumn()
        Rows.folder = newFolder()
        saveSQLiteSettings(Rows.folder)
        Dim table As New Rows
        For Each r In {row("ana", True, 1, 1), row("berta", False, 2, 2), row("carla", True, 3, 3), row("dora", False, 4, 4)}
            table.add(r)
        Next
        table.synchronize(True)
        Dim eq = selectCondition.operatorEnum.equals
        Assert.Equal("ana,berta,carla,dora", names(table.list(New selectCondition("id", selectCondition.operatorEnum.greaterThan, 0))))
        Assert.Equal("ana,carla", names(table.list(New selectCondition("active", eq, 1))))
        Assert.Equal("carla,dora", names(table.list(New selectCondition("created", selectCondition.operatorEnum.greaterThan, New Date(2024, 1, 2, 12, 0, 0)))))
        Assert.Equal("berta", names(table.list(New selectCondition("secret", eq, "clave berta", True))))
        Assert.Equal("dora", names(table.list(New selectCondition("tags", eq, CObj(New List(Of String) From {"dora", "x"})))))
        Assert.Equal("ana", names(table.list(New selectCondition("name", selectCondition.operatorEnum.endsWith, "na"))))
        Assert.Equal("berta", names(table.list(New selectCondition("notes", selectCondition.operatorEnum.contains, "rt"))))
        ' active = 0 AND (name = ana OR name = dora): each condition carries the link to the next.
        Assert.Equal("dora", names(table.list(
            New selectCondition("active", eq, 0, selectCondition.AndOrOrenum.ANDvalue, True),
            New selectCondition("name", eq, "ana", selectCondition.AndOrOrenum.ORvalue),
            New selectCondition("name", eq, "dora", selectCondition.AndOrOrenum.ANDvalue, False, True))))
    End Sub

    <SQLiteFact>
    Sub ChoosesTheBackendFromTheEncryptedSettingsFile()
        Dim sqliteFolder = newFolder()
        saveSQLiteSettings(sqliteFolder)
        Assert.DoesNotContain("tests.sqlite", File.ReadAllText(Path.Combine(sqliteFolder, "dalconfig.txt")))
        Dim settings As New databaseSettings(sqliteFolder)
        Assert.Equal(databaseSettings.SQLType.SQLite, settings.DATABASE_TYPE)
        Assert.Equal("Data Source=""" & Path.Combine(sqliteFolder, "tests.sqlite") & """;foreign keys=true;Connection Timeout=30;journal_mode=WAL;", settings.defaultConnectionString)
        Assert.IsType(Of DALite)(DAL.DAL.defaultConnection("tests", sqliteFolder))
        Assert.True(databaseSettings.testConnection(5, sqliteFolder))

        ' A damaged first copy is read from the second.
        File.WriteAllText(Path.Combine(sqliteFolder, "dalconfig.txt"), "dañado")
        Assert.Equal(databaseSettings.SQLType.SQLite, New databaseSettings(sqliteFolder).DATABASE_TYPE)

        Dim customFolder = newFolder()
        databaseSettings.saveConnectionSettings("Server=127.0.0.1,1;Database=x", customFolder)
        Dim custom As New databaseSettings(customFolder)
        Assert.Equal(databaseSettings.SQLType.CustomConnectionString, custom.DATABASE_TYPE)
        Assert.Equal("Server=127.0.0.1,1;Database=x", custom.connectionString("otra"))
        Assert.IsType(Of DALServer)(DAL.DAL.defaultConnection("x", customFolder))
    End Sub

    <Fact>
    Sub SqlServerAndAzureSettingsChooseTheirBackends()
        Dim serverFolder = newFolder()
        databaseSettings.saveConnectionSettings(databaseSettings.SQLType.SQLServer, "ventas", "", "127.0.0.1,1", "app", "p", "debughost", "dbg", "q", serverFolder, True, False)
        Dim server As New databaseSettings(serverFolder)
        Assert.Equal("Server=127.0.0.1,1;Uid=app;Pwd=p;Integrated Security = false;initial catalog=ventas;Connection Timeout=30;Encrypt=True;TrustServerCertificate=False", server.defaultConnectionString)
        Assert.Contains("initial catalog=master;Connection Timeout=5;", server.masterConnectionString(5))
        Dim serverConnection = DAL.DAL.defaultConnection("", serverFolder)
        Assert.IsType(Of DALServer)(serverConnection)
        Assert.Equal(server.defaultConnectionString, CType(serverConnection, DALServer).connectionString)
        Dim refused As Exception = Nothing
        Assert.False(databaseSettings.testConnection(2, serverFolder, refused))
        Assert.NotNull(refused)

        Dim azureFolder = newFolder()
        databaseSettings.saveConnectionSettings(databaseSettings.SQLType.Azure, "ventas", "", "127.0.0.1", "app", "p", "", "", "", azureFolder)
        Dim azure As New databaseSettings(azureFolder)
        Assert.Equal("Server=tcp:127.0.0.1,1433;Initial Catalog=ventas;Persist Security Info=False;User ID=app;Password=p;MultipleActiveResultSets=False;Encrypt=True;TrustServerCertificate=False;Connection Timeout=30;", azure.defaultConnectionString)
        Assert.IsType(Of DALAzure)(DAL.DAL.defaultConnection("ventas", azureFolder))
        Assert.Equal("ventas", New RowsIn(azureFolder).databaseName)

        ' Settings that cannot be written are an error, not a silent keep of the old ones.
        Dim blocked = newFolder()
        Directory.CreateDirectory(Path.Combine(blocked, "dalconfig.txt"))
        Assert.ThrowsAny(Of UnauthorizedAccessException)(Sub() databaseSettings.saveConnectionSettings(databaseSettings.SQLType.Azure, "ventas", "", "127.0.0.1", "app", "p", "", "", "", blocked))
        Assert.ThrowsAny(Of UnauthorizedAccessException)(Sub() databaseSettings.saveConnectionSettings("Server=127.0.0.1,1;Database=x", blocked))
    End Sub

    Private Class RowsIn
        Inherits Rows
        Private ReadOnly settingsFolder As String
        Sub New(folder As String)
            settingsFolder = folder
        End Sub
        Public Overrides Function databaseConfigurationFolderPath() As String
            Return settingsFolder
        End Function
    End Class

    <SQLiteFact>
    Sub LowLevelCallsOnSQLite()
        Dim folder = newFolder()
        saveSQLiteSettings(folder)
        Dim db As New DALite(folder)
        db.testConnection(5)
        Assert.False(db.checkIfTableExists("Pares"))
        Dim columns As New List(Of sqlColumnProperties) From {New sqlColumnProperties("id", dbTypes.int, True), New sqlColumnProperties("clave", dbTypes.varchar, False), New sqlColumnProperties("valor", dbTypes.int, False),
            New sqlColumnProperties("etiquetas", dbTypes.serialized, False), New sqlColumnProperties("secreto", dbTypes.encrypted, False), New sqlColumnProperties("peso", dbTypes.float, False)}
        Assert.True(db.createTableIfNotExists("Pares", columns).success)
        Assert.True(db.checkIfTableExists("Pares"))
        Assert.True(db.insertSingleRow("Pares", New List(Of Object) From {0, "uno", 1, New List(Of String) From {"a"}, "oculto", 2.5}, columns).success)
        Dim table = db.rawSQL("SELECT clave, valor, etiquetas, secreto, peso FROM Pares")
        Assert.Equal("uno", table.Rows(0)("clave"))
        Assert.Equal(1L, table.Rows(0)("valor"))
        Assert.Equal(New List(Of String) From {"a"}, settingsCS.serializer.stringToObject(table.Rows(0)("etiquetas")))
        Assert.Equal("oculto", settingsCS.serializer.stringToObject(settingsCS.Encrypt.DecryptText(table.Rows(0)("secreto"))))
        Assert.Equal(2.5, table.Rows(0)("peso"))
        Assert.Equal(0, db.rawSQL("SELECT * FROM NoExiste").Rows.Count)
    End Sub

    <Fact>
    Sub CryptoHashesEncryptsAndOverwrites()
        Dim crypto As New cryptoLib.Crypto
        Assert.Equal(Convert.ToBase64String(New Security.Cryptography.SHA512Managed().ComputeHash(Text.Encoding.ASCII.GetBytes("abc"))), crypto.HashStringToBase64String("abc"))
        Dim encrypted = crypto.EncryptStringToBase64String("texto secreto", "clave")
        Assert.Equal("texto secreto", crypto.DecryptStringFromBase64String(encrypted, "clave"))
        Dim bytes = crypto.EncryptBytes(New Byte() {1, 2, 3, 4, 5}, "clave")
        Assert.Equal(New Byte() {1, 2, 3, 4, 5}, crypto.DecryptBytes(bytes, "clave"))

        Dim folder = newFolder() & "\"
        Dim plain = folder & "plano.txt"
        File.WriteAllText(plain, New String("a"c, 300000))
        Assert.Equal(crypto.HashFileToBase64String(plain), Convert.ToBase64String(New Security.Cryptography.SHA512Managed().ComputeHash(File.ReadAllBytes(plain))))
        Dim progress As Long = 0
        Dim completedPath As String = ""
        Dim completed As Integer = 0
        AddHandler crypto.CryptoProgress, Sub(sender, e) progress = e.BytesDone
        AddHandler crypto.CryptoCompleted, Sub(sender, e)
                                               completedPath = e.filePath
                                               completed += 1
                                           End Sub
        crypto.EncryptFile(plain, folder & "cifrado.cryx", "clave", False)
        Assert.Equal(300000L, progress)
        Assert.NotEqual(File.ReadAllBytes(plain), File.ReadAllBytes(folder & "cifrado.cryx"))
        crypto.DecryptFile(folder & "cifrado.cryx", folder & "descifrado.bin", "clave")
        Assert.Equal(folder & "descifrado.txt", completedPath)
        Assert.Equal(File.ReadAllText(plain), File.ReadAllText(completedPath))

        crypto.OverwriteFile(plain)
        Assert.False(File.Exists(plain))
        Assert.Equal(3, completed)
    End Sub

End Class
