''' <summary>
''' Checks how CydanexCRM operations answer when a required value is Nothing or an id is unknown.
''' Inserts return the database error as text, GetAll calls raise a fault, and GetSpec calls return
''' an empty table.
''' </summary>
<Collection("service")>
Public Class ErrorPathTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    <Fact>
    Public Sub AnInsertWithARequiredValueLeftAsNothingAnswersTheErrorMessage()
        ' For the first four calls Nothing goes in the document ID. For the sample it goes in the
        ' message, the last argument but one.
        Dim Answers As String() = {
            Crm.InsertKPI(Token, "ENT-ERR", Nothing, "Acme", "kpi@example.com", Created, "Olu"),
            Crm.InsertPTO(Token, "ENT-ERR", Nothing, "Acme", Created, "Olu"),
            Crm.InsertSpotCheck(Token, "ENT-ERR", "Belt wear", Nothing, "Acme", Created, "Olu"),
            Crm.InsertTestWork(Token, "ENT-ERR", "Wear trial", Nothing, "Acme", Created, "Olu"),
            Crm.InsertSample(Token, "ENT-ERR", "Report", "Site", "Acme", "Contact", "Belt", "2", "None", "Courier", "Dry", "Trial", "Sipho", "", "Lebo", Created, "Send", "Lab", Nothing, "No")}
        Assert.All(Answers.Take(4), Sub(Answer) Assert.Contains("'@DocumentID', which was not supplied", Answer))
        Assert.Contains("'@Message', which was not supplied", Answers(4))
        ' The failed PTO insert left no row under this test's key.
        Assert.Empty(Rows(Crm.GetAllPTO(Token, "ENT-ERR", 0)))
    End Sub

    <Fact>
    Public Sub AGetAllWithTheEntityKeyLeftAsNothingAnswersAFault()
        Dim Calls As Func(Of String)() = {
            Function() Crm.GetAllPTO(Token, Nothing, CustomerNumber), Function() Crm.GetAllChecklist(Token, Nothing, CustomerNumber),
            Function() Crm.GetAllSAR(Token, Nothing, CustomerNumber)}
        Assert.All(Calls, Sub([Call]) Assert.Contains("'@EntityKey', which was not supplied", Assert.Throws(Of FaultException)(Function() [Call]()).Message))
    End Sub

    <Fact>
    Public Sub AGetSpecOfAnUnknownIdGivesAnEmptyTable()
        ' Rows still needs a Table in each answer, so an unknown id must give a table with no rows
        ' rather than no table at all.
        Dim Answers As String() = {Crm.GetSpecKPI(Token, 987654), Crm.GetSpecPTO(Token, 987654), Crm.GetSpecSpotCheck(Token, 987654), Crm.GetSpecTestWork(Token, 987654), Crm.GetSpecComplaint(Token, 987654), Crm.GetSpecCustomer(Token, 987654), Crm.GetSpecSample(Token, 987654)}
        Assert.All(Answers, Sub(Answer) Assert.Empty(Rows(Answer)))
    End Sub
End Class
