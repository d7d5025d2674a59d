' Response contract that returns a list of publicLink records with a success flag and an error
' message under fixed serialized names.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(Name:="publicLinkListResponse")>
    Public Class publicLinkListResponse
        <DataMember(name:="list")>
        Public Property list As List(Of publicLink)

        <DataMember(name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean


    End Class
End Namespace
