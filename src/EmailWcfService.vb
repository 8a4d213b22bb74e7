Imports MimeKit
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports System.Configuration

''' <summary>
''' Sends one HTML email per call through an SMTP server configured in AppSettings.
''' </summary>
Public Class EmailWcfService
    Implements IEmailService

    Private ReadOnly SmtpHost As String = ConfigurationManager.AppSettings("SmtpHost")
    ''' <summary>
    ''' These fields are read when the instance is constructed; a missing or non-numeric SmtpPort
    ''' makes Integer.Parse throw there, before any send.
    ''' </summary>
    Private ReadOnly SmtpPort As Integer = Integer.Parse(ConfigurationManager.AppSettings("SmtpPort"))
    Private ReadOnly SmtpUser As String = ConfigurationManager.AppSettings("SmtpUser")
    Private ReadOnly SmtpPass As String = ConfigurationManager.AppSettings("SmtpPass")
    Private ReadOnly DefaultFrom As String = ConfigurationManager.AppSettings("EmailFrom")

    Public Function SendEmail(ByVal Token As String, ByVal toAddress As String, ByVal subject As String, ByVal htmlBody As String) As String Implements IEmailService.SendEmail
        ' build message
        Dim msg As New MimeMessage()
        ' MailboxAddress.Parse throws on an address it cannot parse, so a bad EmailFrom setting or
        ' toAddress fails before connecting.
        msg.From.Add(MailboxAddress.Parse(DefaultFrom))
        msg.To.Add(MailboxAddress.Parse(toAddress))
        msg.Subject = subject
        msg.Body = New TextPart(MimeKit.Text.TextFormat.Html) With {
        .Text = htmlBody
    }

        ' send via SMTP
        Using client As New SmtpClient()
            ' SecureSocketOptions.Auto lets MailKit choose between SSL on connect and STARTTLS
            ' based on the port.
            client.Connect(SmtpHost, SmtpPort, SecureSocketOptions.Auto)
            client.Authenticate(SmtpUser, SmtpPass)
            client.Send(msg)
            client.Disconnect(True)
        End Using

        ' Returns the string "True" only after Send succeeds; connection, authentication or send
        ' errors propagate as exceptions rather than being returned as text.
        Return True
    End Function
End Class
