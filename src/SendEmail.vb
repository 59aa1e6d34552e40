''' <summary>
''' Sends one HTML, UTF-8 email through an SMTP host with an explicit user name and password, and
''' reports success as a Boolean instead of throwing.
''' </summary>
Public Class SendEmail
    Public Shared Function sendEmial(ByVal Mhost As String, ByVal MEmailAdd As String, ByVal Mname As String, ByVal Mpassword As String, ByVal Msubject As String, ByVal Mbody As String, ByVal MReciveAdd As String) As Boolean

        Dim client As New System.Net.Mail.SmtpClient()
        client.Host = Mhost
        client.UseDefaultCredentials = False
        client.Credentials = New System.Net.NetworkCredential(Mname, Mpassword)
        client.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
        Dim mail As New System.Net.Mail.MailMessage(MEmailAdd, MReciveAdd)
        mail.Subject = Msubject  '主题
        mail.Body = Mbody  '内容
        mail.BodyEncoding = System.Text.Encoding.UTF8
        mail.IsBodyHtml = True
        Try
            client.Send(mail)  '发送邮件
        Catch ex As Exception
            Return False
        Finally
            mail.Dispose()
            client.Dispose()
        End Try
        Return True
    End Function
End Class
