''' <summary>
''' Implements IService1: GetData wraps the integer in a fixed message, and GetDataUsingDataContract
''' throws ArgumentNullException on Nothing and otherwise appends "Suffix" when BoolValue is True,
''' returning the same instance, so "ab" becomes "abSuffix".
''' </summary>
Public Class Service1
    Implements IService1

    Public Function GetData(ByVal value As Integer) As String _
           Implements IService1.GetData
        Return String.Format("You entered: {0}", value)
    End Function

    Public Function GetDataUsingDataContract(ByVal composite As CompositeType) _
           As CompositeType Implements IService1.GetDataUsingDataContract
        If composite Is Nothing Then
            Throw New ArgumentNullException("composite")
        End If
        If composite.BoolValue Then
            composite.StringValue &= "Suffix"
        End If
        Return composite
    End Function

End Class
