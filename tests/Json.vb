''' <summary>Reads the JSON text of a DataSet that the CRM operations answer with.</summary>
Public Module Json
    Public Function Rows(ByVal DataSetJson As String) As JArray
        Return CType(JObject.Parse(DataSetJson)("Table"), JArray)
    End Function
End Module
