''' <summary>
''' Checks that a complaint's fields reach their columns and that GetAllComplaint filters on the
''' final sign-off status. It uses the shared InsertTwo check, then changes one record's status
''' through UpdateComplaint.
''' </summary>
<Collection("service")>
Public Class ComplaintsTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    ''' <summary>
    ''' Builds a complaint with fixed field values, so only the key and the status differ between
    ''' calls.
    ''' </summary>
    Private Shared Function Complaint(ByVal Entity As String, ByVal Status As String) As Complaints.ComplaintData
        Return New Complaints.ComplaintData With {.Entity = Entity, .Document = "CMP-1", .Originator = "Olu", .Customer = "Acme", .ComplaintDateDate = New Date(2026, 6, 7), .Quantity = 3, .ComplaintValid = True, .FinalSignOffStatus = Status}
    End Function

    <Fact>
    Public Sub ComplaintsMapTheirFieldsAndAreListedBySignOffStatus()
        Dim Ids As Integer() = InsertTwo(Function(Key) Crm.InsertComplaint(Token, Complaint(Key, "Open")), Function(Key, Number) Crm.GetAllComplaint(Token, Key, Number, "Open", ""), "ComplaintID")
        ' Ids(1) is the record stored under the customer number. Its Document and
        ' ComplaintDateDate come back as the DocumentID and ComplaintDate columns.
        Dim Kept As JToken = Spec(Crm.GetSpecComplaint(Token, Ids(1)))
        Assert.Equal("CMP-1", Kept.Value(Of String)("DocumentID"))
        Assert.Equal(New Date(2026, 6, 7), Kept.Value(Of Date)("ComplaintDate"))
        Assert.Equal(3, Kept.Value(Of Integer)("Quantity"))
        Assert.True(Kept.Value(Of Boolean)("ComplaintValid"))

        Dim Closed As Complaints.ComplaintData = Complaint(EntityKey, "Closed")
        Closed.ComplaintID = Ids(0)
        Closed.Document = "CMP-2"
        Assert.Equal("True", Crm.UpdateComplaint(Token, Closed))
        ' Once the first record is closed, the open list holds only the second. Spec fails unless
        ' exactly one row matches.
        Assert.Equal(Ids(1), Spec(Crm.GetAllComplaint(Token, EntityKey, CustomerNumber, "Open", "")).Value(Of Integer)("ComplaintID"))
        Dim Row As JToken = Spec(Crm.GetAllComplaint(Token, EntityKey, CustomerNumber, "Closed", ""))
        Assert.Equal(Ids(0), Row.Value(Of Integer)("ComplaintID"))
        Assert.Equal("CMP-2", Row.Value(Of String)("DocumentID"))
        Assert.Equal("Acme", Row.Value(Of String)("Customer"))
    End Sub
End Class
