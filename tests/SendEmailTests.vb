Imports netDumbster.smtp
Imports TEMPer1W
Imports Xunit

' One class, so that its tests never run in parallel on port 25.
Public Class SendEmailTests
    ''' <summary>
    ''' Loopback address, so mail goes only to a listener on this machine, and each test either
    ''' starts one on port 25 or leaves none.
    ''' </summary>
    Private Const Host As String = "127.0.0.1"

    <Fact>
    Public Sub DeliversHtmlUtf8MailAndReturnsTrue()
        Using server As SimpleSmtpServer = SimpleSmtpServer.Start(25)
            ' The degree sign and Chinese text make the exact body comparison below pass only if
            ' the text survives the declared UTF-8 encoding.
            Dim body As String = "<p>Probe 1: <b>38,5 °C</b> 温度报警</p>"
            Assert.True(SendEmail.sendEmial(Host, "logger@example.com", "logger", "", "Alarm: probe 1", body, "ops@example.com"))

            Assert.Equal(1, server.ReceivedEmailCount)
            Dim mail As SmtpMessage = server.ReceivedEmail(0)
            Assert.Equal("logger@example.com", mail.FromAddress.Address)
            Assert.Equal("ops@example.com", Assert.Single(mail.ToAddresses).Address)
            Assert.Equal("Alarm: probe 1", mail.Subject)
            ' Exactly one part is allowed, so the HTML body must arrive as a single part rather
            ' than multipart.
            Dim part As SmtpMessagePart = Assert.Single(mail.MessageParts)
            Assert.Contains("Content-Type: text/html; charset=utf-8", mail.Data)
            Assert.Equal(body, part.BodyData)
        End Using
    End Sub

    <Fact>
    Public Sub ReturnsFalseWhenNothingListens()
        ' No server is started here, so the failed connection must come back as False, not as an
        ' exception.
        Assert.False(SendEmail.sendEmial(Host, "logger@example.com", "logger", "", "Alarm", "<p>x</p>", "ops@example.com"))
    End Sub

    <Fact>
    Public Sub ThrowsForAnEmptyReceiveAddress()
        ' ThrowsAny accepts ArgumentException or any subclass, so an empty receive address must
        ' throw rather than return False.
        Assert.ThrowsAny(Of ArgumentException)(
            Function() SendEmail.sendEmial(Host, "logger@example.com", "logger", "", "Alarm", "<p>x</p>", ""))
    End Sub
End Class
