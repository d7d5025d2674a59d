Public Class setup

    ''' <summary>
    ''' Saves DAL connection settings of type Azure named "APIFirmas".
    ''' </summary>
    Shared Sub setupConnection()
        DAL.databaseSettings.saveConnectionSettings(DAL.databaseSettings.SQLType.Azure, "APIFirmas", "", "sqlserver.example", "dbuser", "<password>", "sqlserver.example", "dbuser", "<password>", "", False, False)


    End Sub
End Class
