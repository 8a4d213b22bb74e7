' Stand-in for ASP.NET's System.Web.Configuration.WebConfigurationManager, which IIS hosting gives
' and ASP.NET Core does not: only ConnectionStrings, read through System.Configuration's
' ConfigurationManager from the program's App.config.
Namespace Global.System.Web.Configuration

    Public Class WebConfigurationManager
        Public Shared ReadOnly Property ConnectionStrings As ConnectionStringSettingsCollection
            Get
                Return ConfigurationManager.ConnectionStrings
            End Get
        End Property
    End Class

End Namespace
