Public Class setup

    ''' <summary>
    ''' Saves DAL connection settings of type conexAzureAppService named "APIFirmas".
    ''' </summary>
    Shared Sub setupConnection()
        DAL.databaseSettings.saveConnectionSettings(DAL.databaseSettings.SQLType.conexAzureAppService, "APIFirmas", "", "sqlserver.example", "dbuser", "<password>", "sqlserver.example", "dbuser", "<password>", "", False, False)


    End Sub
End Class
