' Data contracts for application preferences. preferencesResponse wraps one
' calnedexPreferencesValues, which holds two URLs, an application code and a key colour string. It
' also nests smtpConfig mail settings and updateConfig scheduling, along with version and
' passwordSHA strings. The DataMember attributes give no explicit names, so renaming a property
' changes its serialized name.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract()>
    Public Class smtpConfig
        <DataMember()>
        Public Property hostName As String
        <DataMember()>
        Public Property userName As String
        <DataMember()>
        Public Property password As String
        <DataMember()>
        Public Property SSL As Boolean

    End Class

    <Serializable()>
    <DataContract()>
    Public Class updateConfig
        <DataMember()>
        Public Property automaticUpdateEnabled As Boolean
        ''' <summary>
        ''' An Integer that is read together with the updateMeridiem string. The contract places no
        ''' range on either value.
        ''' </summary>
        <DataMember()>
        Public Property updateHour As Integer
        <DataMember()>
        Public Property updateMeridiem As String
    End Class

    <Serializable()>
    <DataContract()>
    Public Class calnedexPreferencesValues
        <DataMember()>
        Public Property ID_APIUrl As String
        <DataMember()>
        Public Property ID_FormUrl As String
        <DataMember()>
        Public Property ID_ApplicationCode As String
        <DataMember()>
        Public Property keyColorHex As String
        ''' <summary>
        ''' mailConfig and update are class references, and either one stays Nothing when the
        ''' payload omits it.
        ''' </summary>
        <DataMember()>
        Public Property mailConfig As smtpConfig
        <DataMember()>
        Public Property update As updateConfig
        <DataMember()>
        Public Property version As String
        <DataMember()>
        Public Property passwordSHA As String

    End Class
    <Serializable()>
    <DataContract()>
    Public Class preferencesResponse
        <DataMember()>
        Public Property preferences As calnedexPreferencesValues
        <DataMember()>
        Public Property errorMessage As String
        <DataMember()>
        Public Property success As Boolean

    End Class
End Namespace
