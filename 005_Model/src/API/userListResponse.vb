' Response contract that returns a list of userWithOptions entries with a success flag and an
' error message under fixed serialized names.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(Name:="userListResponse")>
    Public Class userListResponse

        <DataMember(name:="users")>
        Public Property users As List(Of userWithOptions)

        <DataMember(name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean


    End Class
End Namespace
