' Data contracts for a company record. company carries identity and contact strings, parent and
' administrator ids, user and quota limits, and embeds a companyLicence and a companyOptions
' object. Each member has an explicit serialized name equal to its property name, so a property
' can be renamed without changing the wire format as long as its Name argument is kept.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(name:="companyLicence")>
    Public Class companyLicence

        ''' <summary>
        ''' A plain Integer whose values this contract does not define.
        ''' </summary>
        <DataMember(Name:="mode")>
        Public Property mode As Integer
        <DataMember(Name:="licenceInstallationDate")>
        Public Property licenceInstallationDate As Date

    End Class

    <Serializable()>
    <DataContract(name:="companyOptions")>
    Public Class companyOptions
        <DataMember(Name:="canEncrypt")>
        Public Property canEncrypt As Boolean
    End Class

    <Serializable()>
    <DataContract(name:="company")>
    Public Class company
        <DataMember(Name:="companyId")>
        Public Property companyId As Integer

        <DataMember(Name:="name")>
        Public Property name As String

        <DataMember(Name:="cif")>
        Public Property cif As String

        <DataMember(Name:="contactPerson")>
        Public Property contactPerson As String

        <DataMember(Name:="phoneNumber")>
        Public Property phoneNumber As String

        ''' <summary>
        ''' A non-nullable Integer, so a parent id absent from the payload reads as 0 and not as
        ''' Nothing.
        ''' </summary>
        <DataMember(Name:="parentCompanyId")>
        Public Property parentCompanyId As Integer

        <DataMember(Name:="administratorUserId")>
        Public Property administratorUserId As Integer

        <DataMember(Name:="companyLicence")>
        Public Property companyLicence As companyLicence

        <DataMember(Name:="maximumUsers")>
        Public Property maximumUsers As Integer

        <DataMember(Name:="maximumQuotaInGigaBytes")>
        Public Property maximumQuotaInGigaBytes As Integer

        <DataMember(Name:="currentQuotaInKBytes")>
        Public Property currentQuotaInKBytes As Integer

        <DataMember(Name:="companyOptions")>
        Public Property companyOptions As companyOptions
    End Class
End Namespace
