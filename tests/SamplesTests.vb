<Collection("service")>
Public Class SamplesTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    Private Function Insert(ByVal EntityKey As String, ByVal ReportName As String) As Integer
        Return CInt(Crm.InsertSample(Token, EntityKey, ReportName, "Site", "Customer", "Contact", "Belt", "2", "None", "Courier", "Handle dry", "Trial", "Sipho", "", "Lebo", New Date(2026, 5, 6), "Send", "Lab", "Thanks", "No"))
    End Function

    <Fact>
    Public Sub UpdateSampleMovesARequestToCompleted()
        Dim OpenID As Integer = Insert("ENT-S", "Open request")
        Dim DoneID As Integer = Insert("314", "Done request")
        Assert.Equal("True", Crm.UpdateSample(Token, DoneID, "314", "Done request", "Site", "Customer", "Contact", "Belt", "2", "None", "Courier", "Handle dry", "Trial", "Sipho", "", "Lebo", New Date(2026, 5, 6), "Send", "Lab", "Thanks", "Yes"))

        Assert.Equal(OpenID, Rows(Crm.GetAllSample(Token, "ENT-S", 314, "No")).Single().Value(Of Integer)("SampleID"))
        Assert.Equal(DoneID, Rows(Crm.GetAllSample(Token, "ENT-S", 314, "Yes")).Single().Value(Of Integer)("SampleID"))
        Assert.Equal("Yes", Rows(Crm.GetSpecSample(Token, DoneID)).Single().Value(Of String)("Completed"))
    End Sub
End Class
