''' <summary>
''' Tells the user how the run goes without waiting for them, so worker threads can call it too:
''' the text goes to the console and to the log.
''' </summary>
Module message
    Public Sub print(ByVal text As String)
        Console.WriteLine(text)
        log.Anotacion(text)
    End Sub
End Module
