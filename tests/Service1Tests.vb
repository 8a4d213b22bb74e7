''' <summary>
''' Checks the echo and data-contract operations at /Service1.svc through a client that the shared
''' ServiceHost fixture builds in the constructor; each test compares the returned text, or expects
''' a SOAP fault when Nothing is sent.
''' </summary>
<Collection("service")>
Public Class Service1Tests
    Private ReadOnly Service As IService1

    Public Sub New(Host As ServiceHost)
        Service = Host.Client(Of IService1)("/Service1.svc")
    End Sub

    <Fact>
    Public Sub GetDataEchoesTheNumber()
        Assert.Equal("You entered: 42", Service.GetData(42))
    End Sub

    <Fact>
    Public Sub GetDataUsingDataContractSuffixesOnlyWhenBoolValueIsTrue()
        Assert.Equal("abcSuffix", Service.GetDataUsingDataContract(New CompositeType With {.BoolValue = True, .StringValue = "abc"}).StringValue)
        Assert.Equal("abc", Service.GetDataUsingDataContract(New CompositeType With {.BoolValue = False, .StringValue = "abc"}).StringValue)
    End Sub

    <Fact>
    Public Sub GetDataUsingDataContractRefusesNothing()
        Assert.Throws(Of FaultException)(Function() Service.GetDataUsingDataContract(Nothing))
    End Sub
End Class
