' Stand-in for the outside mail server that EmailWcfService sends through, which can't be had here:
' a small SMTP server on the SmtpServer package. It takes the service's settings file and a folder.
' It listens at the settings' SmtpHost and SmtpPort, offers AUTH without TLS, accepts only the
' settings' SmtpUser and SmtpPass, and writes each message it accepts to the folder as an .eml file.
Module Program
    Sub Main(args As String())
        Dim Settings As XElement = XElement.Load(args(0)).Element("appSettings")
        Dim Setting As Func(Of String, String) = Function(Key) Settings.Elements("add").Single(Function(Add) Add.@key = Key).@value
        Directory.CreateDirectory(args(1))
        Dim Listen As New IPEndPoint(IPAddress.Parse(Setting("SmtpHost")), CInt(Setting("SmtpPort")))
        Dim Options As ISmtpServerOptions = New SmtpServerOptionsBuilder().ServerName("localhost").Endpoint(Sub(Endpoint) Endpoint.Endpoint(Listen).AllowUnsecureAuthentication(True).AuthenticationRequired(True)).Build()
        Dim Services As New ComponentModel.ServiceProvider()
        Services.Add(New FolderStore With {.Folder = args(1)})
        Services.Add(New SettingsAuthenticator With {.SmtpUser = Setting("SmtpUser"), .SmtpPass = Setting("SmtpPass")})
        Console.WriteLine("SMTP stand-in listening on " & Listen.ToString() & ", messages in " & Path.GetFullPath(args(1)))
        Call New SmtpServer.SmtpServer(Options, Services).StartAsync(CancellationToken.None).Wait()
    End Sub
End Module

Class FolderStore
    Inherits MessageStore
    Public Folder As String

    Public Overrides Function SaveAsync(context As ISessionContext, transaction As IMessageTransaction, buffer As ReadOnlySequence(Of Byte), cancellationToken As CancellationToken) As Task(Of SmtpResponse)
        File.WriteAllBytes(Path.Combine(Folder, Date.UtcNow.ToString("yyyyMMddHHmmssfffffff") & ".eml"), buffer.ToArray())
        Return Task.FromResult(SmtpResponse.Ok)
    End Function
End Class

Class SettingsAuthenticator
    Implements IUserAuthenticator
    Public SmtpUser As String
    Public SmtpPass As String

    Public Function AuthenticateAsync(context As ISessionContext, user As String, password As String, cancellationToken As CancellationToken) As Task(Of Boolean) Implements IUserAuthenticator.AuthenticateAsync
        Return Task.FromResult(user = SmtpUser AndAlso password = SmtpPass)
    End Function
End Class
