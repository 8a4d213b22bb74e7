' Declares a WCF contract with two operations and CompositeType, a data contract whose two
' DataMember properties are the fields serialized when Service1 exchanges it.
Imports System.ServiceModel
Imports System.Runtime.Serialization

<ServiceContract()>
Public Interface IService1

    <OperationContract()>
    Function GetData(ByVal value As Integer) As String

    <OperationContract()>
    Function GetDataUsingDataContract(ByVal composite As CompositeType) _
        As CompositeType
End Interface


<DataContract()>
Public Class CompositeType

    <DataMember()>
    Public Property BoolValue As Boolean
    <DataMember()>
    Public Property StringValue As String
End Class
