''' <summary>
''' Sends mail through EmailWcfService and reads what the SMTP server wrote into the folder that
''' Host.Mail names, one .eml file per accepted message.
''' </summary>
<Collection("service")>
Public Class EmailTests
    Private ReadOnly Email As IEmailService
    Private ReadOnly Mail As String

    Public Sub New(Host As ServiceHost)
        Email = Host.Client(Of IEmailService)("/EmailWcfService.svc")
        Mail = Host.Mail
    End Sub

    <Fact>
    Public Sub SendEmailDeliversTheHtmlMessageThroughTheSmtpServer()
        ' Listing the files before sending lets the new message be found by difference. Single
        ' fails if no message arrives or more than one does.
        Dim Before As String() = Directory.GetFiles(Mail)
        Assert.Equal("True", Email.SendEmail("token", "buyer@example.com", "Quote 17", "<p>Your <b>quote</b> is ready</p>"))

        Dim Message As MimeMessage = MimeMessage.Load(Directory.GetFiles(Mail).Except(Before).Single())
        Assert.Equal("noreply@teldatix.local", Message.From.Mailboxes.Single().Address)
        Assert.Equal("buyer@example.com", Message.To.Mailboxes.Single().Address)
        Assert.Equal("Quote 17", Message.Subject)
        Assert.Equal("<p>Your <b>quote</b> is ready</p>", Message.HtmlBody)
    End Sub

    <Fact>
    Public Sub SendEmailRefusesAMalformedAddressAndStoresNothing()
        Dim Before As Integer = Directory.GetFiles(Mail).Length
        ' The service answers a bad address with a fault, and the unchanged file count shows that
        ' no message reached the server.
        Assert.Throws(Of FaultException)(Function() Email.SendEmail("token", "not an address", "Quote 18", "<p>x</p>"))
        Assert.Equal(Before, Directory.GetFiles(Mail).Length)
    End Sub
End Class
