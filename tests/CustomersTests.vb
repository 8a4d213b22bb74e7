''' <summary>
''' Checks customer insert, update and search. GetAllCustomers matches its text against both the
''' name and the entity number, and lists every customer when the text is empty.
''' </summary>
<Collection("service")>
Public Class CustomersTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    ''' <summary>
    ''' Inserts a customer and returns its row, found by name. Spec fails unless the name matches
    ''' exactly one stored customer, so the names used here must stay unique.
    ''' </summary>
    Private Function Insert(ByVal Name As String, ByVal Number As String) As JToken
        Assert.Equal("True", Crm.InsertCustomer(Token, Name, "Mine", Number, "2", "1 Main Rd", "Rosebank", "Johannesburg", "Gauteng", "ZA", "PO 12", "North", "011 555", "ZA", "example.com", "011 556", "Coal", "Mining", "Conveyors", "Belts", "Sipho", "No", "Yes"))
        Return Spec(Crm.GetAllCustomers(Token, Name))
    End Function

    <Fact>
    Public Sub UpdateCustomerChangesProductSoldAndEntityNumber()
        Dim Customer As JToken = Insert("Kestrel Holdings", "KH-1001")
        Insert("Osprey Traders", "OT-2002")
        Dim CustomerID As Integer = Customer.Value(Of Integer)("CustomerID")

        ' Only the entity number and the product sold differ from the inserted values.
        Assert.Equal("True", Crm.UpdateCustomer(Token, CustomerID, "Kestrel Holdings", "Mine", "KH-1999", "2", "1 Main Rd", "Rosebank", "Johannesburg", "Gauteng", "ZA", "PO 12", "North", "011 555", "ZA", "example.com", "011 556", "Coal", "Mining", "Pulleys", "Belts", "Sipho", "No", "Yes"))

        Dim Row As JToken = Spec(Crm.GetSpecCustomer(Token, CustomerID))
        Assert.Equal("Pulleys", Row.Value(Of String)("ProductSold"))
        Assert.Equal("KH-1999", Row.Value(Of String)("EntityNumber"))
        ' The other customer's number is unchanged, so the update touched only the given id.
        Assert.Equal("OT-2002", Spec(Crm.GetAllCustomers(Token, "Osprey")).Value(Of String)("EntityNumber"))
    End Sub

    <Fact>
    Public Sub GetAllCustomersSearchesNameAndNumberAndListsAllWhenEmpty()
        Insert("Harrier Cement", "HC-3003")
        Insert("Falcon Steel", "FS-4004")

        ' A fragment from inside the name finds the first customer, and the next fragment comes
        ' from inside the second customer's entity number.
        Assert.Equal("Harrier Cement", Spec(Crm.GetAllCustomers(Token, "rier Cem")).Value(Of String)("EntityName"))
        Assert.Equal("Falcon Steel", Spec(Crm.GetAllCustomers(Token, "S-400")).Value(Of String)("EntityName"))
        Dim All As JArray = Rows(Crm.GetAllCustomers(Token, ""))
        Assert.Contains(All, Function(Row) Row.Value(Of String)("EntityName") = "Harrier Cement")
        Assert.Contains(All, Function(Row) Row.Value(Of String)("EntityName") = "Falcon Steel")
    End Sub
End Class
