''' <summary>
''' Start of the tray program: start sets up the icon, its menu and the polling, and the message
''' loop keeps them running until Salir.
''' </summary>
Module Program
    Sub Main()
        http.baseURL = If(Configuration.ConfigurationManager.AppSettings("documentServerBaseURL"), http.baseURL)
        Application.EnableVisualStyles()
        Dim tray As New start()
        Application.Run()
    End Sub
End Module
