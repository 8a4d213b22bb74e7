''' <summary>
''' Checks PTOs, checklists, checklist types and SARs. Each record is inserted under both keys
''' through InsertTwo, then updated and read back by id.
''' </summary>
<Collection("service")>
Public Class SafetyTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    <Fact>
    Public Sub PTOsAreKeptAndListedByEitherKey()
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertPTO(Token, Key, "PTO-1", "Acme", Created, "Olu"), Function(Key, Number) Crm.GetAllPTO(Token, Key, Number), "PTOID")(0)
        ' The update changes only the customer name, and the document ID must survive it.
        Assert.Equal("True", Crm.UpdatePTO(Token, Id, EntityKey, "PTO-1", "Acme Mining", Created, "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecPTO(Token, Id))
        Assert.Equal("Acme Mining", Row.Value(Of String)("CustomerName"))
        Assert.Equal("PTO-1", Row.Value(Of String)("DocumentID"))
    End Sub

    <Fact>
    Public Sub ChecklistsAreKeptAndListedByEitherKey()
        ' The last two arguments are the checklist type and the description; the update below
        ' changes only the type.
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertChecklist(Token, Key, "CL-1", "Acme", Created, "Olu", "Ladder", "Weekly"), Function(Key, Number) Crm.GetAllChecklist(Token, Key, Number), "ChecklistID")(0)
        Assert.Equal("True", Crm.UpdateChecklist(Token, Id, EntityKey, "CL-1", "Acme", Created, "Olu", "Scaffold", "Weekly"))
        Dim Row As JToken = Spec(Crm.GetSpecChecklist(Token, Id))
        Assert.Equal("Scaffold", Row.Value(Of String)("ChecklistType"))
        Assert.Equal("Weekly", Row.Value(Of String)("Description"))
    End Sub

    <Fact>
    Public Sub ChecklistTypesAreListedOnceInserted()
        ' Each type insert answers True rather than an id.
        Assert.Equal("True", Crm.InsertChecklistType(Token, "Forklift"))
        Assert.Equal("True", Crm.InsertChecklistType(Token, "Crane"))
        ' The list may hold types beyond these two, so Contains checks only that both are present.
        Dim Types As IEnumerable(Of String) = Rows(Crm.GetChecklistTypes(Token)).Select(Function(Row) Row.Value(Of String)("Type"))
        Assert.Contains("Forklift", Types)
        Assert.Contains("Crane", Types)
    End Sub

    <Fact>
    Public Sub SARsAreKeptAndListedByEitherKey()
        ' Here the third argument is the description, which the update changes while the customer
        ' name stays.
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertSAR(Token, Key, "Near miss", "Acme", Created, "Olu"), Function(Key, Number) Crm.GetAllSAR(Token, Key, Number), "SARID")(0)
        Assert.Equal("True", Crm.UpdateSAR(Token, Id, EntityKey, "Reported", "Acme", Created, "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecSAR(Token, Id))
        Assert.Equal("Reported", Row.Value(Of String)("Description"))
        Assert.Equal("Acme", Row.Value(Of String)("CustomerName"))
    End Sub
End Class
