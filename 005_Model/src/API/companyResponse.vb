' Response contract that returns one company plus a separate companyOptions object, even though
' company also has its own companyOptions member, with success and errorMessage.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(Name:="companyResponse")>
    Public Class companyResponse
        <DataMember(Name:="company")>
        Public Property company As company

        <DataMember(Name:="options")>
        Public Property options As companyOptions

        <DataMember(Name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean

    End Class
End Namespace
