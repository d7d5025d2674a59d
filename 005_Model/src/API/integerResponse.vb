' Response contract that returns one Integer value with a success flag and an error message under
' fixed serialized names.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(Name:="integerResponse")>
    Public Class integerResponse
        <DataMember(name:="value")>
        Public Property value As Integer

        <DataMember(name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean

    End Class
End Namespace
