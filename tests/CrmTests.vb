''' <summary>
''' Base of the CydanexCRM tests: a SOAP client of the started service, and the check that each
''' record job shares: what is stored under an entity key or a customer number is listed by both.
''' </summary>
Public MustInherit Class CrmTests
    Protected Const Token As String = "token"
    Protected Const EntityKey As String = "ENT-A"
    Protected Const CustomerNumber As Integer = 4242
    Protected Shared ReadOnly Created As New Date(2026, 2, 3, 4, 5, 6)
    Protected ReadOnly Crm As ICydanexCRM

    Protected Sub New(Host As ServiceHost)
        Crm = Host.Client(Of ICydanexCRM)("/CydanexCRM.svc")
    End Sub

    ''' <summary>
    ''' Inserts one record under EntityKey and one under CustomerNumber; each answer must be an id,
    ''' GetAll of the two keys must list both and GetAll of other keys neither. Returns both ids.
    ''' </summary>
    Protected Function InsertTwo(Insert As Func(Of String, String), GetAll As Func(Of String, Integer, String), IdColumn As String) As Integer()
        Dim Answers As String() = {Insert(EntityKey), Insert(CStr(CustomerNumber))}
        Assert.All(Answers, Sub(Answer) Assert.Matches("^\d+$", Answer))
        Dim Ids As Integer() = Answers.Select(Function(Answer) CInt(Answer)).ToArray()
        Assert.Equal(Ids, Rows(GetAll(EntityKey, CustomerNumber)).Select(Function(Row) Row.Value(Of Integer)(IdColumn)).OrderBy(Function(Id) Id))
        Assert.Empty(Rows(GetAll("ENT-OTHER", 9999)))
        Return Ids
    End Function

    ''' <summary>The rows of the JSON text of a DataSet that the CRM operations answer with.</summary>
    Protected Shared Function Rows(ByVal DataSetJson As String) As JArray
        Return CType(JObject.Parse(DataSetJson)("Table"), JArray)
    End Function

    Protected Shared Function Spec(ByVal DataSetJson As String) As JToken
        Return Rows(DataSetJson).Single()
    End Function

    ''' <summary>Calls an operation whose arguments are too many to write out, Token first.</summary>
    Protected Function Invoke(ByVal Operation As String, ParamArray Arguments As Object()) As String
        Return CStr(GetType(ICydanexCRM).GetMethod(Operation).Invoke(Crm, Arguments))
    End Function

    Protected Shared Function ParameterNames(ByVal Operation As String) As String()
        Return GetType(ICydanexCRM).GetMethod(Operation).GetParameters().Select(Function(Parameter) Parameter.Name).ToArray()
    End Function
End Class
