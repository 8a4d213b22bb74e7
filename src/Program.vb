''' <summary>
''' Hosts the three WCF contracts over SOAP on ASP.NET Core with SoapCore, in place of IIS. The
''' address comes from --urls.
''' </summary>
Module Program
    Sub Main(args As String())
        Dim builder As WebApplicationBuilder = WebApplication.CreateBuilder(args)
        builder.Services.AddSoapCore()
        builder.Services.AddTransient(Of CydanexCRM)()
        builder.Services.AddTransient(Of EmailWcfService)()
        builder.Services.AddTransient(Of Service1)()
        Dim app As WebApplication = builder.Build()
        app.UseSoapEndpoint(Of CydanexCRM)("/CydanexCRM.svc", New SoapEncoderOptions())
        app.UseSoapEndpoint(Of EmailWcfService)("/EmailWcfService.svc", New SoapEncoderOptions())
        app.UseSoapEndpoint(Of Service1)("/Service1.svc", New SoapEncoderOptions())
        app.Run()
    End Sub
End Module
