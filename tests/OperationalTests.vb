''' <summary>
''' Checks spot checks and sales forecasts. Each is inserted under both keys through InsertTwo, then
''' updated and read back by id.
''' </summary>
<Collection("service")>
Public Class OperationalTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    <Fact>
    Public Sub SpotChecksAreKeptAndListedByEitherKey()
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertSpotCheck(Token, Key, "Belt wear", "SC-1", "Acme", Created, "Olu"), Function(Key, Number) Crm.GetAllSpotCheck(Token, Key, Number), "SpotCheckID")(0)
        Assert.Equal("True", Crm.UpdateSpotCheck(Token, Id, EntityKey, "Belt wear", "SC-2", "Acme", Created, "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecSpotCheck(Token, Id))
        Assert.Equal("SC-2", Row.Value(Of String)("DocumentID"))
        Assert.Equal("Belt wear", Row.Value(Of String)("Description"))
    End Sub

    <Fact>
    Public Sub SalesForecastsStoreSalesPersonAndEveryMonth()
        ' After the token, the key and five fixed values come the 36 month parameters.
        Dim Months As String() = ParameterNames("InsertSaleForecast").Skip(7).ToArray()
        Assert.Equal(36, Months.Length)
        ' Each month's value is its own parameter name with the figure appended, so a value in the
        ' wrong column shows another month's name. The 77 is the product id.
        Dim Arguments As Func(Of String, String, Object()) = Function(Key, Figure) New Object() {Token, Key, "Sipho", "Belt", Created, "Olu", 77}.Concat(Months.Select(Function(Month) CObj(Month & Figure))).ToArray()
        Dim Id As Integer = InsertTwo(Function(Key) Invoke("InsertSaleForecast", Arguments(Key, "1")), Function(Key, Number) Crm.GetAllSaleForecast(Token, Key, Number), "SaleID")(0)
        Assert.Equal("Sipho", Spec(Crm.GetSpecSaleForecast(Token, Id)).Value(Of String)("SalePerson"))

        ' UpdateSaleForecast takes the id after the token and then the insert's arguments, so the
        ' token is dropped from those. Figure 2 replaces the value for every month.
        Assert.Equal("True", Invoke("UpdateSaleForecast", New Object() {Token, Id}.Concat(Arguments(EntityKey, "2").Skip(1)).ToArray()))
        Dim Row As JToken = Spec(Crm.GetSpecSaleForecast(Token, Id))
        Assert.Equal(Months.Select(Function(Month) Month & "2"), Months.Select(Function(Month) Row.Value(Of String)(Month)))
        Assert.Equal(77, Row.Value(Of Integer)("ProductID"))
    End Sub
End Class
