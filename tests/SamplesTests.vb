''' <summary>
''' Checks that UpdateSample can mark a request completed and that GetAllSample filters on that flag
''' across both keys.
''' </summary>
<Collection("service")>
Public Class SamplesTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    ''' <summary>
    ''' Every field except the key and the report name is fixed, and the completed flag is No. CInt
    ''' fails if the answer is error text rather than an id.
    ''' </summary>
    Private Function Insert(ByVal Key As String, ByVal ReportName As String) As Integer
        Return CInt(Crm.InsertSample(Token, Key, ReportName, "Site", "Customer", "Contact", "Belt", "2", "None", "Courier", "Handle dry", "Trial", "Sipho", "", "Lebo", New Date(2026, 5, 6), "Send", "Lab", "Thanks", "No"))
    End Function

    <Fact>
    Public Sub UpdateSampleMovesARequestToCompleted()
        Dim OpenID As Integer = Insert("ENT-S", "Open request")
        Dim DoneID As Integer = Insert("314", "Done request")
        Assert.Equal("True", Crm.UpdateSample(Token, DoneID, "314", "Done request", "Site", "Customer", "Contact", "Belt", "2", "None", "Courier", "Handle dry", "Trial", "Sipho", "", "Lebo", New Date(2026, 5, 6), "Send", "Lab", "Thanks", "Yes"))

        ' Both keys go in one call. The No list holds only the open request, and the Yes list
        ' holds only the updated one.
        Assert.Equal(OpenID, Spec(Crm.GetAllSample(Token, "ENT-S", 314, "No")).Value(Of Integer)("SampleID"))
        Assert.Equal(DoneID, Spec(Crm.GetAllSample(Token, "ENT-S", 314, "Yes")).Value(Of Integer)("SampleID"))
        Assert.Equal("Yes", Spec(Crm.GetSpecSample(Token, DoneID)).Value(Of String)("Completed"))
    End Sub
End Class
