''' <summary>
''' Starts the built service as its users start it, in a folder of its own with a new database made
''' from src/schema.sql, beside the SMTP stand-in, and hands out SOAP clients for its endpoints.
''' </summary>
Public Class ServiceHost
    Implements IDisposable

    ''' <summary>
    ''' Every file of a run lives under this temp folder, which is also both programs' working
    ''' directory, so Dispose removes it all with one recursive delete.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateTempSubdirectory("teldatix").FullName
    ''' <summary>
    ''' This path is handed to the SMTP program as its last argument.
    ''' </summary>
    Public ReadOnly Mail As String = Path.Combine(Folder, "mail")
    Private ReadOnly Address As String
    Private ReadOnly Service As Process
    Private ReadOnly Smtp As Process

    Public Sub New()
        Using Database As New SqliteConnection("Data Source=" & Path.Combine(Folder, "teldatix.db"))
            Database.Open()
            Using Command As SqliteCommand = Database.CreateCommand()
                Command.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "schema.sql"))
                Command.ExecuteNonQuery()
            End Using
        End Using
        Dim ServiceDll As String = Path.Combine(AppContext.BaseDirectory, "TeldaTix.dll")
        ' SmtpHost and SmtpPort are read from the service's own config, the same file passed to
        ' the SMTP program, to wait for that program below.
        Dim Settings As KeyValueConfigurationCollection = ConfigurationManager.OpenExeConfiguration(ServiceDll).AppSettings.Settings
        Smtp = Start(Path.Combine(AppContext.BaseDirectory, "SmtpStandIn.dll"), ServiceDll & ".config", Mail)
        Address = "http://127.0.0.1:" & FreePort()
        Service = Start(ServiceDll, "--urls", Address)
        Using Http As New Net.Http.HttpClient()
            ' Startup counts as done once the WSDL is served; Wait rethrows a failure as an
            ' exception, which WaitFor catches and retries.
            WaitFor(Sub() Http.GetStringAsync(Address & "/Service1.svc?wsdl").Wait())
        End Using
        ' Connecting and at once disposing a TcpClient only proves the SMTP port accepts
        ' connections.
        WaitFor(Sub() Call New TcpClient(Settings("SmtpHost").Value, CInt(Settings("SmtpPort").Value)).Dispose())
    End Sub

    ''' <summary>
    ''' Calls Ready up to 100 times with 200 ms sleeps after failures, so about 20 seconds before
    ''' TimeoutException; the first call that doesn't throw ends the wait.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal Ready As Action)
        For Attempt As Integer = 1 To 100
            Try
                Ready()
                Return
            Catch ex As Exception
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New TimeoutException("a started program did not answer")
    End Sub

    Private Function Start(ParamArray Arguments As String()) As Process
        Dim Info As New ProcessStartInfo("dotnet", Arguments) With {.WorkingDirectory = Folder}
        Return Process.Start(Info)
    End Function

    Private Shared Function FreePort() As Integer
        ' Port 0 makes the OS choose an unused port, and the listener is stopped at once so the
        ' service can bind it.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
    End Function

    Public Function Client(Of T)(ByVal ServicePath As String) As T
        ' Unlimited message size and reader quotas keep large replies from being rejected by the
        ' client.
        Dim Binding As New BasicHttpBinding With {.MaxReceivedMessageSize = Integer.MaxValue, .ReaderQuotas = XmlDictionaryReaderQuotas.Max}
        Return New ChannelFactory(Of T)(Binding, New EndpointAddress(Address & ServicePath)).CreateChannel()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Program As Process In {Service, Smtp}
            ' Kill(True) ends the whole process tree, and waiting for exit means no program still
            ' holds files when the folder is deleted.
            Program.Kill(True)
            Program.WaitForExit()
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' xUnit makes one ServiceHost for all classes in the "service" collection and disposes it after
''' them, so they share one service and database.
''' </summary>
<CollectionDefinition("service")>
Public Class ServiceCollection
    Implements ICollectionFixture(Of ServiceHost)
End Class
