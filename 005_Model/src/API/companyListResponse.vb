' Response contract that returns a list of company records with a success flag and an error
' message under fixed serialized names.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(name:="companyListResponse")>
    Public Class companyListResponse

        <DataMember(Name:="companies")>
        Public Property companies As List(Of company)

        <DataMember(name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean

    End Class
End Namespace
