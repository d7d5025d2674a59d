Imports System.Net.Sockets

''' <summary>
''' Stand-in SMTP server on 127.0.0.1: it takes every message it is sent and keeps its envelope
''' recipients and its text.
''' </summary>
Public Class SmtpServer

    Public Class receivedMessage
        Public Property recipients As New List(Of String)
        Public Property data As String
    End Class

    Private ReadOnly listener As TcpListener
    Public ReadOnly Property messages As New List(Of receivedMessage)

    Public Sub New(ByVal port As Integer)
        listener = New TcpListener(IPAddress.Loopback, port)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim t As New Thread(Sub()
                                While True
                                    Try
                                        Dim client = listener.AcceptTcpClient()
                                        ThreadPool.QueueUserWorkItem(Sub() talk(client))
                                    Catch ex As Exception
                                        Exit While
                                    End Try
                                End While
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub talk(ByVal client As TcpClient)
        Using stream As NetworkStream = client.GetStream(), reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
            Dim message As New receivedMessage
            writer.WriteLine("220 localhost stand-in")
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim command As String = line.ToUpperInvariant
                If command.StartsWith("EHLO") OrElse command.StartsWith("HELO") Then
                    writer.WriteLine("250 localhost")
                ElseIf command.StartsWith("RCPT TO:") Then
                    message.recipients.Add(line.Substring(8).Trim(" "c, "<"c, ">"c))
                    writer.WriteLine("250 OK")
                ElseIf command = "DATA" Then
                    writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                    Dim text As New Text.StringBuilder
                    Do
                        line = reader.ReadLine()
                        If line Is Nothing OrElse line = "." Then Exit Do
                        text.AppendLine(If(line.StartsWith(".."), line.Substring(1), line))
                    Loop
                    message.data = text.ToString
                    SyncLock messages
                        messages.Add(message)
                    End SyncLock
                    message = New receivedMessage
                    writer.WriteLine("250 OK")
                ElseIf command = "QUIT" Then
                    writer.WriteLine("221 Bye")
                    Exit Do
                Else
                    writer.WriteLine("250 OK")
                End If
            Loop
        End Using
        client.Close()
    End Sub

End Class
