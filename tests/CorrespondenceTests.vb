''' <summary>
''' Checks the KPI, document, key account rating, traffic light, battery limit and brickwalling
''' operations. Each record is inserted under both keys through InsertTwo, updated, and read back by
''' id. Operations with long argument lists are called through Invoke. Their trailing arguments are
''' built from the interface's parameter names, so each value's place can be told from the column it
''' lands in.
''' </summary>
<Collection("service")>
Public Class CorrespondenceTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    <Fact>
    Public Sub KPIsAreKeptAndListedByEitherKey()
        ' InsertTwo returns the ids in insertion order, so (0) is the record stored under
        ' EntityKey, which the update keeps under that key.
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertKPI(Token, Key, "KPI-1", "Acme", "kpi@example.com", Created, "Olu"), Function(Key, Number) Crm.GetAllKPIs(Token, Key, CStr(Number)), "KPIID")(0)
        Assert.Equal("True", Crm.UpdateKPI(Token, Id, EntityKey, "KPI-2", "Acme", "kpi@example.com", Created, "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecKPI(Token, Id))
        Assert.Equal("KPI-2", Row.Value(Of String)("DocumentID"))
        Assert.Equal("kpi@example.com", Row.Value(Of String)("Email"))
        Assert.Equal(Created, Row.Value(Of Date)("DateCreated"))
    End Sub

    <Fact>
    Public Sub DocumentsStoreDocumentIDInDocumentsIDAndDatePickedInDate()
        Dim Picked As New Date(2026, 4, 1)
        ' The document ID and the picked date are passed apart from the creation date, so the
        ' asserts below can tell which column each one lands in.
        Dim Ids As Integer() = InsertTwo(Function(Key) Crm.InsertDocument(Token, Key, "DOC-1", "Acme", "Acme", "Us", "Letter", "Site 1", Created, Picked, "Olu"), Function(Key, Number) Crm.GetAllDocuments(Token, Key, CStr(Number)), "DocID")
        Dim Kept As JToken = Spec(Crm.GetSpecDocument(Token, Ids(1)))
        Assert.Equal("DOC-1", Kept.Value(Of String)("DocumentsID"))
        Assert.Equal(Picked, Kept.Value(Of Date)("Date"))
        Assert.Equal(Created, Kept.Value(Of Date)("DateCreated"))

        Assert.Equal("True", Crm.UpdateDocument(Token, Ids(0), EntityKey, "DOC-2", "Acme", "Acme", "Us", "Letter", "Site 1", Created, Picked.AddDays(1), "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecDocument(Token, Ids(0)))
        Assert.Equal("DOC-2", Row.Value(Of String)("DocumentsID"))
        Assert.Equal(Picked.AddDays(1), Row.Value(Of Date)("Date"))
        Assert.Equal("Site 1", Row.Value(Of String)("SiteName"))
    End Sub

    <Fact>
    Public Sub KeyAccountRatingsAreKeptAndListedByEitherKey()
        ' Five distinct ratings are stored, and the update changes only the last rating and the
        ' updater. This shows that each rating keeps its own column.
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertKAM(Token, Key, "KAM-1", 1, 2, 3, 4, 5, Created, "Olu"), Function(Key, Number) Crm.GetAllKAMs(Token, Key, CStr(Number)), "KAMID")(0)
        Assert.Equal("True", Crm.UpdateKAM(Token, Id, EntityKey, "KAM-1", 1, 2, 3, 4, 9, Created, "Ayo"))
        Dim Row As JToken = Spec(Crm.GetSpecKAM(Token, Id))
        Assert.Equal({1, 2, 3, 4, 9}, {"LifeOfMine", "PriceSensitivity", "PotentialTurnover", "Profitability", "Margins"}.Select(Function(Column) Row.Value(Of Integer)(Column)))
        Assert.Equal("Ayo", Row.Value(Of String)("UpdatedBy"))
    End Sub

    <Fact>
    Public Sub TrafficLightFlagsKeepTheirPlaces()
        ' The first nine parameters are the token, the key and seven fixed values; the 64 after
        ' them are the flags.
        Dim Flags As String() = ParameterNames("InsertTrafficLight").Skip(9).ToArray()
        Assert.Equal(64, Flags.Length)
        ' Every third flag is True, counting from the first, so 22 of the 64 are True. A flag
        ' written to a neighbouring column would break the pattern.
        Dim Arguments As Func(Of String, Object()) = Function(Key) New Object() {Token, Key, "TL-1", "Eval", Created.AddDays(30), Created, "Upd", "Olu", "Amber"}.Concat(Flags.Select(Function(Flag, Place) CObj(Place Mod 3 = 0))).ToArray()
        Dim Id As Integer = InsertTwo(Function(Key) Invoke("InsertTrafficLight", Arguments(Key)), Function(Key, Number) Crm.GetAllTrafficLights(Token, Key, CStr(Number)), "TrafficID")(0)
        Dim Row As JToken = Spec(Crm.GetSpecTrafficLight(Token, Id))
        Assert.Equal(Flags.Select(Function(Flag, Place) Place Mod 3 = 0), Flags.Select(Function(Flag) Row.Value(Of Boolean)(Flag)))
        Assert.Equal("Amber", Row.Value(Of String)("OverallLight"))
        Assert.Equal(Created.AddDays(30), Row.Value(Of Date)("NextSession"))
    End Sub

    ''' <summary>
    ''' Only the description changes on update, and the document ID is asserted unchanged.
    ''' </summary>
    <Fact>
    Public Sub BatteryLimitsAreKeptAndListedByEitherKey()
        Dim Id As Integer = InsertTwo(Function(Key) Crm.InsertBatteryLimit(Token, Key, "BL-1", "Acme", "Plant fence", Created, "Olu"), Function(Key, Number) Crm.GetAllBatteryLimits(Token, Key, CStr(Number)), "BatteryID")(0)
        Assert.Equal("True", Crm.UpdateBatteryLimit(Token, Id, EntityKey, "BL-1", "Acme", "Plant gate", Created, "Olu"))
        Dim Row As JToken = Spec(Crm.GetSpecBatteryLimit(Token, Id))
        Assert.Equal("Plant gate", Row.Value(Of String)("Description"))
        Assert.Equal("BL-1", Row.Value(Of String)("DocumentID"))
    End Sub

    ''' <summary>The 75 scores after UpdatedBy: ScoreNow, ScoreAim and ScoreAim2M, 1 to 25 each.</summary>
    Private Shared Function Scores(ByVal Offset As Integer) As Object()
        ' Place \ 25 picks the group and Place Mod 25 the score within it. For offset zero this
        ' gives 1 to 25, 101 to 125 and 201 to 225, so every value is unique and a swapped column
        ' is caught.
        Return Enumerable.Range(0, 75).Select(Function(Place) CObj(Offset + (Place \ 25) * 100 + Place Mod 25 + 1)).ToArray()
    End Function

    Private Shared Sub AssertScores(ByVal Row As JToken, ByVal Offset As Integer)
        ' The column names run ScoreNow1 to ScoreNow25, then ScoreAim1M1 to 25, then ScoreAim2M1
        ' to 25. This is the same order in which Scores builds the values.
        Dim Columns As IEnumerable(Of String) = {"ScoreNow", "ScoreAim1M", "ScoreAim2M"}.SelectMany(Function(Group) Enumerable.Range(1, 25).Select(Function(Number) Group & Number))
        Assert.Equal(Scores(Offset).Cast(Of Integer)(), Columns.Select(Function(Column) Row.Value(Of Integer)(Column)))
    End Sub

    <Fact>
    Public Sub BrickwallingScoresAndDoneByLandInTheirOwnColumns()
        Dim Ids As Integer() = InsertTwo(Function(Key) Invoke("InsertBrickwalling", New Object() {Token, Key, "BW-1", "Acme", "Desc", Created, "Done", "Upd"}.Concat(Scores(0)).ToArray()), Function(Key, Number) Crm.GetAllBrickwallings(Token, Key, CStr(Number)), "BrickID")
        Dim Kept As JToken = Spec(Crm.GetSpecBrickwalling(Token, Ids(1)))
        Assert.Equal("Done", Kept.Value(Of String)("DoneBy"))
        Assert.Equal(Created, Kept.Value(Of Date)("DateCreated"))
        AssertScores(Kept, 0)

        ' The update moves the creation date by a day and uses offset 1000, so every score changes
        ' to a value from 1001 to 1225. A column left unwritten would still show its old value.
        Assert.Equal("True", Invoke("UpdateBrickwalling", New Object() {Token, Ids(0), EntityKey, "BW-1", "Acme", "Desc", Created.AddDays(1), "Redone", "Upd"}.Concat(Scores(1000)).ToArray()))
        Dim Row As JToken = Spec(Crm.GetSpecBrickwalling(Token, Ids(0)))
        Assert.Equal("Redone", Row.Value(Of String)("DoneBy"))
        Assert.Equal(Created.AddDays(1), Row.Value(Of Date)("DateCreated"))
        Assert.Equal("Desc", Row.Value(Of String)("Description"))
        AssertScores(Row, 1000)
    End Sub
End Class
