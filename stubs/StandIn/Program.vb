' Stand-in servers for runs of the two programs on this machine. Usage:
'   mono StandIn.exe [port] [mail=user@example.com] [password=secret] [tablet=Tableta 1]
'                    [update=<program offered as update> version=<its version>]
' The HTTP server listens on 127.0.0.1:port (8765 by default) and the SMTP server on port + 1.
' Like the document server's desktop programs, it writes a session of the user to their common
' store (ETBox), where the virtual printer reads it.
Module Program
    Sub Main(args As String())
        Dim port As Integer = 8765
        Dim portArg As String = args.FirstOrDefault(Function(a) IsNumeric(a))
        If portArg IsNot Nothing Then port = CInt(portArg)
        Dim server As New ApiServer(port)
        For Each arg As String In args.Where(Function(a) a.Contains("="))
            Dim parts = arg.Split({"="c}, 2)
            Select Case parts(0).ToLower
                Case "mail" : server.userMail = parts(1)
                Case "password" : server.userPassword = parts(1)
                Case "tablet" : server.addTablet(parts(1))
                Case "update" : server.updateFile = parts(1)
                Case "version" : server.updateVersion = parts(1)
            End Select
        Next
        If server.tablets.Count = 0 Then server.addTablet("Tableta 1")
        server.Start()
        server.writeDocumentServerSession()
        Dim smtp As New SmtpServer(port + 1)
        smtp.Start()
        Console.WriteLine("API server: " & server.apiBaseURL)
        Console.WriteLine("Document server: " & server.documentServerBaseURL)
        Console.WriteLine("SOAP services: " & server.baseURL & "soap/<service>  Platform secret: " & server.secret)
        Console.WriteLine("CRL: " & server.crlURL & "  Timestamps: " & server.tsaURL)
        Console.WriteLine("SMTP: 127.0.0.1:" & (port + 1).ToString & "  User: " & server.userMail & " / " & server.userPassword)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
