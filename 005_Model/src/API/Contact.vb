Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(name:="otherContactInfo")>
    Public Class otherContactInfo
        Public Property creationDate As Date
    End Class

    ''' <summary>
    ''' No property in this file has DataMember, so data contract serializers read and write none of
    ''' them.
    ''' </summary>
    <Serializable()>
    <DataContract(name:="contact")>
    Public Class contact
        Public Property contactId As Integer
        Public Property name As String
        Public Property email As String
        Public Property fromUserId As Integer
        Public Property fromCompanyId As Integer
        Public Property other As otherContactInfo
    End Class
End Namespace
