Imports System.Net.Mail
Imports System.IO

''' <summary>server mail que se utiliza para el envio de mensajes</summary>
Public Class mailSender

    Public Property fromMail As String = "soporte@supportteam.example"
    Public Property credentialUserName As String = "soporte@supportteam.example"
    Public Property credentialPassword As String = "<SMTP_PASSWORD>"
    Public Property smtpServer As String = "mail.supportteam.example"
    Public Property ssl As Boolean = False
    Public Property replyToMail As String = "soporte@supportteam.example"


    ''' <summary>
    ''' Each read builds a fresh instance through the constructor, so callers can change its
    ''' properties without affecting later reads. The reply-to argument is omitted, so it falls back
    ''' to "" and no Reply-To address is added.
    ''' </summary>
    Shared ReadOnly Property defaultSender As mailSender
        Get
            Return New mailSender("soporte@healthcare.example", "soporte@healthcare.example", "<DEFAULT_SMTP_PASSWORD>", "mail.healthcare.example", False)
        End Get
    End Property

    ''' <summary>
    ''' Every argument overwrites the matching property initializer, including replyToMail; when
    ''' pReplyToMail is omitted it becomes "" and sendMailWithoutTryCatch skips the Reply-To step.
    ''' </summary>
    Sub New(ByVal psenderMail As String, ByVal psenderUserName As String, ByVal psenderPassword As String, ByVal psmtpServer As String, ByVal pssl As Boolean, Optional ByVal pReplyToMail As String = "")
        fromMail = psenderMail
        credentialUserName = psenderUserName
        credentialPassword = psenderPassword
        smtpServer = psmtpServer
        ssl = pssl
        replyToMail = pReplyToMail
    End Sub

    ''' <summary>
    ''' Wraps sendMailWithoutTryCatch so that any failure is logged with the exception and the call
    ''' arguments instead of reaching the caller; the body is logged only by its length.
    ''' </summary>
    Sub sendMail(ByVal sendToAdresses() As String, ByVal ccoAdresses() As String, ByVal subject As String, ByVal htmlbody As String, Optional ByVal rutaAdjunto As String = "", Optional ByVal imagePathArray() As String = Nothing)
        Try
            sendMailWithoutTryCatch(sendToAdresses, ccoAdresses, subject, htmlbody, rutaAdjunto, imagePathArray)
        Catch ex As Exception
            log.Anotacion(ex)
            ' If() substitutes an empty array, so a Nothing imagePathArray is logged as an empty
            ' list.
            log.Anotacion("Parámetros: " & vbCrLf &
                          "sendToAdresses: " & String.Join(",", sendToAdresses) & vbCrLf &
                          "ccoAdresses: " & String.Join(",", ccoAdresses) & vbCrLf &
                          "subject: " & subject & vbCrLf &
                          vbCrLf &
                          "htmlbody Length: " & htmlbody.Length.ToString & vbCrLf &
                          vbCrLf &
                          "ruta adjunto: " & rutaAdjunto & vbCrLf &
                          "imagePathArray: " & String.Join(",", If(imagePathArray, New String() {})))
        End Try
    End Sub

    ''' <summary>
    ''' The first recipient goes into the MailMessage constructor and the rest are joined with
    ''' commas and added afterwards, so sendToAdresses needs at least one address; e.g.
    ''' {"a","b","c"} gives "a" first, then "b,c" is added to To.
    ''' </summary>
    Sub sendMailWithoutTryCatch(ByVal sendToAdresses() As String, ByVal ccoAdresses() As String, ByVal subject As String, ByVal htmlbody As String, Optional ByVal rutaAdjunto As String = "", Optional ByVal imagePathArray() As String = Nothing)

        Dim correo As New System.Net.Mail.MailMessage(New MailAddress(fromMail), New MailAddress(sendToAdresses(0)))

        ' Only the local parameter is reassigned, so the caller's array keeps all its addresses.
        Dim l As List(Of String) = sendToAdresses.ToList
        l.RemoveAt(0)
        sendToAdresses = l.ToArray

        If sendToAdresses.Length > 0 Then
            correo.To.Add(String.Join(",", sendToAdresses))
        End If

        ' ccoAdresses must not be Nothing; an empty array adds no blind copies.
        If ccoAdresses.Length > 0 Then
            correo.Bcc.Add(String.Join(",", ccoAdresses))
        End If

        correo.Subject = subject.Trim
        correo.Body = htmlbody
        correo.Priority = MailPriority.Normal
        correo.IsBodyHtml = True

        'responder a
        If replyToMail <> "" Then
            Dim sb As MailAddress = New MailAddress(replyToMail)
            correo.ReplyToList.Add(sb)
        End If

        Dim htmlView As AlternateView = AlternateView.CreateAlternateViewFromString(htmlbody, Nothing, "text/html")

        ' Images are referenced from the HTML by content id: the first path gets img0, the second
        ' img1 and so on, so the body must use cid:img0, cid:img1 to show them.
        Dim c As Integer = 0
        If imagePathArray IsNot Nothing Then
            For Each imagePath As String In imagePathArray
                Dim image As LinkedResource = New LinkedResource(imagePath)
                image.ContentId = "img" & c.ToString
                htmlView.LinkedResources.Add(image)
                c += 1
            Next
        End If

        ' This view carries the linked images, which the plain Body assignment above cannot hold.
        correo.AlternateViews.Add(htmlView)

        Dim smtp As SmtpClient = New SmtpClient
        Dim ncr As New System.Net.NetworkCredential(credentialUserName, credentialPassword)
        smtp.Credentials = ncr

        smtp.EnableSsl = ssl
        smtp.Host = smtpServer

        ' An empty or nonexistent path makes File.Exists false, so the attachment is skipped
        ' without error.
        If File.Exists(rutaAdjunto) Then
            Dim adjunto As New Attachment(rutaAdjunto)
            correo.Attachments.Add(adjunto)
        End If

        ' Sends synchronously; any failure propagates to the caller, which is what sendMail
        ' catches and logs.
        smtp.Send(correo)
    End Sub

End Class
