Imports System.Web.Script.Serialization
Imports System.Collections.Generic

Namespace API_GARRITO

    'POJO
    <Serializable()>
    Public Class basicResponse
        Property errorMessage As String

        Property success As Boolean
    End Class

    <Serializable()>
    Public Class versionsMetadataListResponse
        Property errorMessage As String

        Property success As Boolean
    End Class

    <Serializable()>
    Public Class filePermission
        Property canView As Boolean

        Property canModify As Boolean

        Property canDelete As Boolean
    End Class

    <Serializable()>
    Public Class idAndUserId
        Property objectId As String

        Property userId As String
    End Class

    <Serializable()>
    Public Class gdFileInfo
        Property fileId As Integer

        Property fromCompanyId As Integer

        Property ownerMail As String

        Property name As String

        ''' <summary>
        ''' Tags are fifteen separate slots rather than a list, and any of them may be Nothing.
        ''' </summary>
        Property tag1 As String

        Property tag2 As String

        Property tag3 As String

        Property tag4 As String

        Property tag5 As String

        Property tag6 As String

        Property tag7 As String

        Property tag8 As String

        Property tag9 As String

        Property tag10 As String

        Property tag11 As String

        Property tag12 As String

        Property tag13 As String

        Property tag14 As String

        Property tag15 As String

        Property dateAdded As Date

        ''' <summary>
        ''' Integer caps this at 2,147,483,647 bytes, about 2 GiB.
        ''' </summary>
        Property sizeInBytes As Integer

        Property hasVersions As Boolean

        ''' <summary>
        ''' An Integer that is never set reads as 0, so 0 cannot be told apart from a missing value.
        ''' </summary>
        Property versionOfFileId As Integer

        Property SHA As String

        Property RMean As Integer

        Property GMean As Integer

        Property BMean As Integer

        Property inTrash As Boolean

        ''' <summary>
        ''' Date is a value type, so an unset date holds Date.MinValue and never Nothing. Test
        ''' against Date.MinValue instead.
        ''' </summary>
        Property dateDeleted As Date

        Property exists As Boolean

        Property effectivePermission As filePermission

        ''' <summary>
        ''' The list properties have no initializer, so they stay Nothing until assigned. Guard them
        ''' before iterating.
        ''' </summary>
        Property publicLinks As List(Of idAndUserId)

        Property alerts As List(Of idAndUserId)
    End Class

    <Serializable()>
    Public Class PLLocation
        Property ip As String

        Property country_code As String

        Property country_name As String

        Property region_code As String

        Property region_name As String

        Property city As String

        Property zip_code As String

        Property time_zone As String

        ''' <summary>
        ''' Coordinates are kept as strings. Callers must parse them and handle an empty or Nothing
        ''' value.
        ''' </summary>
        Property latitude As String

        Property longitude As String

        Property metro_code As String
    End Class

    <Serializable()>
    Public Class report_publicLink_clientRow
        Property rowId As Integer

        Property linkId As String

        Property actionType As String

        Property userMail As String

        Property companyId As Integer

        Property dateOfRecord As Date

        Property location As PLLocation

        Property description As String
    End Class

    <Serializable()>
    Public Class reportFileRow
        Property rowId As Integer

        Property otherInfo As String

        Property fileName As String

        Property actionType As String

        Property userMail As String

        Property companyId As Integer

        Property dateOfRecord As Date

        Property description As String
    End Class

    <Serializable()>
    Public Class publicLink
        Property linkId As String

        Property fileIds As List(Of Integer)

        Property passwordHash As String

        Property creationDate As Date

        ''' <summary>
        ''' As with dateDeleted, an unset expiry reads as Date.MinValue, not Nothing.
        ''' </summary>
        Property expiryDate As Date

        Property fromUserId As Integer

        Property fromCompanyId As Integer

        Property message As String

        Property attempts As Integer

        Property signature As String

        Property files As List(Of gdFileInfo)

        Property history As List(Of report_publicLink_clientRow)

        Property mailsHistory As List(Of reportFileRow)
    End Class

    <Serializable()>
    Public Class publicLinkResponse
        Property value As publicLink

        Property errorMessage As String

        Property success As Boolean
    End Class

End Namespace
