' Declares one WCF operation that takes a Token, recipient, subject and HTML body and returns a
' String.
Imports System.ServiceModel
Imports System.Web
<ServiceContract()>
Public Interface IEmailService

    <OperationContract()>
    Function SendEmail(ByVal Token As String, ByVal ToAddress As String, ByVal Subject As String, ByVal HtmlBody As String) As String

End Interface
