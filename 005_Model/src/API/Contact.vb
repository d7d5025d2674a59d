Imports System.Runtime.Serialization

Namespace API
    ''' <summary>
    ''' Marked for both runtime serialization and DataContractSerializer; the name given here sets
    ''' the serialized element name.
    ''' </summary>
    <Serializable()>
    <DataContract(name:="otherContactInfo")>
    Public Class otherContactInfo
        <DataMember(name:="creationDate")>
        Public Property creationDate As Date
    End Class

    <Serializable()>
    <DataContract(name:="contact")>
    Public Class contact
        <DataMember(name:="contactId")>
        Public Property contactId As Integer
        <DataMember(name:="name")>
        Public Property name As String
        <DataMember(name:="email")>
        Public Property email As String
        <DataMember(name:="fromUserId")>
        Public Property fromUserId As Integer
        <DataMember(name:="fromCompanyId")>
        Public Property fromCompanyId As Integer
        ''' <summary>
        ''' Serialized as a nested "other" element using otherContactInfo's contract; since
        ''' EmitDefaultValue keeps its default, Nothing is still written, as a nil element.
        ''' </summary>
        <DataMember(name:="other")>
        Public Property other As otherContactInfo
    End Class
End Namespace
