''' <summary>
''' Runs the test-work and VM-presentation operations against the shared service: each test passes
''' InsertTwo an insert call, a listing call and the id column name, takes element 0 of its result
''' as Id, updates that record and reads it back to check the changed fields.
''' </summary>
<Collection("service")>
Public Class TechnicalTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    <Fact>
    Public Sub TestWorkIsKeptAndListedByEitherKey()
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertTestWork(Token, Key, "Wear trial", "TW-1", "Acme", Created, "Olu"), Function(Key, Number) Crm.GetAllTestWork(Token, Key, Number), "TestID")(0)
        Assert.Equal("True", Crm.UpdateTestWork(Token, Id, EntityKey, "Wear trial done", "TW-1", "Acme", Created, "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecTestWork(Token, Id))
        Assert.Equal("Wear trial done", Row.Value(Of String)("Description"))
        Assert.Equal("TW-1", Row.Value(Of String)("DocumentID"))
    End Sub

    <Fact>
    Public Sub VMPresentationsAreKeptAndListedByEitherKey()
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertVMPresentation(Token, Key, "Quarterly", "VM-1", "Acme", Created, "Olu"), Function(Key, Number) Crm.GetAllVMPresentation(Token, Key, Number), "VMPresID")(0)
        Assert.Equal("True", Crm.UpdateVMPresentation(Token, Id, EntityKey, "Quarterly", "VM-1", "Acme", Created.AddDays(7), "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecVMPresentation(Token, Id))
        ' The update moved the date by seven days, so this shows DateCreated was rewritten rather
        ' than kept from the insert.
        Assert.Equal(Created.AddDays(7), Row.Value(Of Date)("DateCreated"))
        Assert.Equal("Quarterly", Row.Value(Of String)("Description"))
    End Sub
End Class
