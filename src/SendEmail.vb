''' <summary>
''' Builds one HTML message from FromEmail, shown as DisplayName, to the single ToEmail address. It
''' then sends it synchronously through an SmtpClient that logs in as FromEmail with Password, so
''' any send failure reaches the caller.
''' </summary>
Public Class SendEmail
    'Host and port come from system.net/mailSettings in Web.config.
    Public Sub Sender(ByVal FromEmail As String, ByVal DisplayName As String, ByVal Password As String, ByVal ToEmail As String, ByVal Body As String, ByVal Subject As String, ByVal Attachment As String)
        Dim Mail As New MailMessage(New MailAddress(FromEmail, DisplayName), New MailAddress(ToEmail))
        Mail.Subject = Subject
        Mail.Body = Body
        Mail.IsBodyHtml = True
        Dim Smtp As New SmtpClient()
        Smtp.Credentials = New Net.NetworkCredential(FromEmail, Password)
        Smtp.Send(Mail)
    End Sub
End Class
