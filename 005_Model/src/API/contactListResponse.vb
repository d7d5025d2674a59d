' Response contract that returns a list of contact records with a success flag and an error
' message under fixed serialized names.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(name:="contactListResponse")>
    Public Class contactListResponse
        <DataMember(name:="contacts")>
        Public Property contacts As List(Of contact)

        <DataMember(name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean

    End Class
End Namespace
