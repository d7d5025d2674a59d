' Data contracts for a user as the API returns it. userResponse wraps one userWithOptions, which
' pairs a user record with its per-company options. Those options nest a permissions object and
' lists of default file permissions for users and for groups. The DataMember attributes give no
' explicit names, so the property names are the serialized names, and renaming a property changes
' the wire format.
Imports System.Runtime.Serialization

Namespace API

    ''' <summary>
    ''' The five permission flags are plain Booleans, so any flag absent from the payload reads as
    ''' False.
    ''' </summary>
    <Serializable()>
    <DataContract()>
    Public Class UserCompanyPermissions
        <DataMember()>
        Public Property canReadOthersDocuments As Boolean

        <DataMember()>
        Public Property canUpload As Boolean

        <DataMember()>
        Public Property canDelete As Boolean

        <DataMember()>
        Public Property canModify As Boolean

        <DataMember()>
        Public Property canAdministrate As Boolean
    End Class
    <Serializable()>
    <DataContract()>
    Public Class companyUserOptions
        <DataMember()>
        Public Property maxQuotaInKiloBytes As Integer
        <DataMember()>
        Public Property currentQuotaInKBytes As Integer
        <DataMember()>
        Public Property nickname As String
        ''' <summary>
        ''' A class reference that stays Nothing when the payload omits it, so check it before
        ''' reading any flag.
        ''' </summary>
        <DataMember()>
        Public Property permissions As UserCompanyPermissions
        <DataMember()>
        Public Property defaultFileUsersPermission As List(Of defaultUserFilePermission)
        <DataMember()>
        Public Property defaultFileGroupsPermission As List(Of defaultGroupFilePermission)
        <DataMember()>
        Public Property isMailbox As Boolean
    End Class

    <Serializable()>
    <DataContract()>
    Public Class userWithOptions
        <DataMember()>
        Public Property info As user
        <DataMember()>
        Public Property options As companyUserOptions
    End Class

    <Serializable()>
    <DataContract()>
    Public Class userResponse
        <DataMember()>
        Public Property user As userWithOptions
        <DataMember()>
        Public Property errorMessage As String

        <DataMember()>
        Public Property success As Boolean
    End Class

End Namespace
