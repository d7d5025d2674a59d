' Data contract that returns a list of integers with a success flag and an error message, each
' under a fixed serialized name.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(Name:="ListOfIntegerResponse")>
    Public Class ListOfIntegerResponse
        <DataMember(name:="value")>
        Public Property value As List(Of Integer)

        <DataMember(name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean
    End Class
End Namespace
