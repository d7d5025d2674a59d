' Plain data classes describe the payloads exchanged with a remote service: files, public share
' links, access history, notifications, library items with their fields and rows, previews and
' chat messages. Every class is marked Serializable and holds only auto-implemented properties,
' with no methods or validation. The classes nest into one another. The most widely reused record
' is gdFileInfo. The Response classes wrap a single value or list together with a success flag and
' an errorMessage. Both Namespace blocks are merged by the compiler into the same API_GARRITO
' namespace.
Imports System.Web.Script.Serialization
Imports System.Collections.Generic

Namespace API_GARRITO

    'POJO
    <Serializable()>
    Public Class basicResponse
        ''' <summary>
        ''' Carries only an outcome, with no payload. Each class named with Response repeats these
        ''' same two properties as its own declarations rather than inheriting them, so a change to
        ''' this pair must be repeated in each of them.
        ''' </summary>
        Property errorMessage As String

        Property success As Boolean
    End Class

    ''' <summary>
    ''' Holds only the outcome pair, exactly like basicResponse.
    ''' </summary>
    <Serializable()>
    Public Class versionsMetadataListResponse
        Property errorMessage As String

        Property success As Boolean
    End Class

    ''' <summary>
    ''' The three flags are independent Booleans, so nothing in the type ties canModify or canDelete
    ''' to canView; gdFileInfo exposes one of these through effectivePermission.
    ''' </summary>
    <Serializable()>
    Public Class filePermission
        Property canView As Boolean

        Property canModify As Boolean

        Property canDelete As Boolean
    End Class

    ''' <summary>
    ''' Both ids are text; gdFileInfo uses lists of these pairs for publicLinks and alerts.
    ''' </summary>
    <Serializable()>
    Public Class idAndUserId
        Property objectId As String

        Property userId As String
    End Class

    ''' <summary>
    ''' This file record is embedded by publicLink, publicLinkForEndUser, metadataListResponse,
    ''' rowObject and chatMessage, so adding, renaming or retyping a member here changes all of
    ''' those payloads.
    ''' </summary>
    <Serializable()>
    Public Class gdFileInfo
        Property fileId As Integer

        Property fromCompanyId As Integer

        Property ownerMail As String

        Property name As String

        ''' <summary>
        ''' The tags are fifteen separate String properties rather than a collection, so code that
        ''' reads or writes them must name each one.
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

        ''' <summary>
        ''' Date, Integer and Boolean members are value types: when never assigned they hold
        ''' Date.MinValue, 0 or False rather than Nothing, so an absent value cannot be told apart
        ''' from those defaults.
        ''' </summary>
        Property dateAdded As Date

        ''' <summary>
        ''' As a 32-bit Integer this tops out at 2,147,483,647 bytes, about 2 GiB.
        ''' </summary>
        Property sizeInBytes As Integer

        ''' <summary>
        ''' hasVersions and versionOfFileId are stored separately, and nothing here keeps them
        ''' consistent with each other.
        ''' </summary>
        Property hasVersions As Boolean

        Property versionOfFileId As Integer

        Property SHA As String

        Property RMean As Integer

        Property GMean As Integer

        Property BMean As Integer

        Property inTrash As Boolean

        Property dateDeleted As Date

        Property exists As Boolean

        ''' <summary>
        ''' Reference-typed members such as this object and the two lists start as Nothing until
        ''' assigned, so readers should check them before dereferencing.
        ''' </summary>
        Property effectivePermission As filePermission

        Property publicLinks As List(Of idAndUserId)

        Property alerts As List(Of idAndUserId)
    End Class

    ''' <summary>
    ''' Every member, including latitude and longitude, is a String, so any numeric use needs
    ''' parsing first.
    ''' </summary>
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

        Property latitude As String

        Property longitude As String

        Property metro_code As String
    End Class

    ''' <summary>
    ''' One history entry for a public link, with the location it came from; publicLink.history
    ''' holds a list of these.
    ''' </summary>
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

    ''' <summary>
    ''' Has the same shape as the public-link row, but with fileName and otherInfo in place of
    ''' linkId and location; publicLink.mailsHistory uses it.
    ''' </summary>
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

        ''' <summary>
        ''' fileIds and files are independent properties, so nothing here keeps the id list in step
        ''' with the full records.
        ''' </summary>
        Property fileIds As List(Of Integer)

        Property passwordHash As String

        Property creationDate As Date

        Property expiryDate As Date

        Property fromUserId As Integer

        Property fromCompanyId As Integer

        Property message As String

        ''' <summary>
        ''' attempts is a plain counter; no limit is enforced in this class.
        ''' </summary>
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
Namespace API_GARRITO
    ''' <summary>
    ''' A reduced view of publicLink without passwordHash, signature or history. Its status flags
    ''' and attemptsLeft are stored values rather than being computed from expiryDate or attempts,
    ''' so they are only as current as whoever fills them in.
    ''' </summary>
    <Serializable()> Public Class publicLinkForEndUser
        Public Property linkId As String
        Public Property fileIds As List(Of Integer)
        Public Property files As List(Of gdFileInfo)
        Public Property isPasswordProtected As Boolean
        Public Property passwordOK As Boolean
        Public Property expires As Boolean
        Public Property hasExpired As Boolean
        ''' <summary>
        ''' DateTime here is the same type as the Date used elsewhere in this file.
        ''' </summary>
        Public Property expiryDate As DateTime
        Public Property message As String
        Public Property senderName As String
        Public Property attemptsLeft As Integer
        Public Property attempts As Integer
        Public Property enabled As Boolean
        ''' <summary>
        ''' The image travels as a Base64 string, so it must be decoded before use as bytes.
        ''' </summary>
        Public Property userImageInBase64 As String
    End Class
    <Serializable()> Public Class publicLinkForEndUserResponse
        Public Property value As publicLinkForEndUser
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    <Serializable()> Public Class metadataListResponse
        Public Property metadata As List(Of gdFileInfo)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    <Serializable()> Public Class fileNotificationSettings
        Public Property dummy As Integer
    End Class
    ''' <summary>
    ''' notificationSettings nests a settings object; daysRemaining is a stored Integer and is not
    ''' computed from notificationDate.
    ''' </summary>
    <Serializable()> Public Class fileNotification
        Public Property fromFileId As Integer
        Public Property fromCompanyId As Integer
        Public Property forUserMail As String
        Public Property notificationDate As DateTime
        Public Property message As String
        Public Property notificationSettings As fileNotificationSettings
        Public Property daysRemaining As Integer
        Public Property fileName As String
    End Class
    <Serializable()> Public Class fileNotificationResponse
        Public Property notification As fileNotification
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    <Serializable()> Public Class fileNotificationListResponse
        Public Property notifications As List(Of fileNotification)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    ''' <summary>
    ''' The coordinates are Doubles so fractional values survive; page is a whole number.
    ''' </summary>
    <Serializable()> Public Class OCRPosition
        Public Property page As Integer
        Public Property x As Double
        Public Property y As Double
        Public Property width As Double
        Public Property height As Double
    End Class
    ''' <summary>
    ''' The type is a free String and is not checked against any list; selectorValues, position and
    ''' the other reference members stay Nothing unless set.
    ''' </summary>
    <Serializable()> Public Class libraryItemField
        Public Property name As String
        Public Property type As String
        Public Property defaultValue As String
        Public Property selectorValues As List(Of String)
        Public Property position As OCRPosition
        Public Property isKey As Boolean
        Public Property displayOrder As Integer
        Public Property isHidden As Boolean
        Public Property isHiddenInMobile As Boolean
    End Class
    ''' <summary>
    ''' Groups an ordered-by-displayOrder set of libraryItemField definitions under one id; the list
    ''' order itself is not sorted here.
    ''' </summary>
    <Serializable()> Public Class libraryItem
        Public Property libraryItemId As Integer
        Public Property name As String
        Public Property singularName As String
        Public Property hideDefaultList As Boolean
        Public Property iconId As Integer
        Public Property fromCompanyId As Integer
        Public Property fields As List(Of libraryItemField)
        Public Property hidden As Boolean
    End Class
    <Serializable()> Public Class libraryItemsResponse
        Public Property value As List(Of libraryItem)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    <Serializable()> Public Class nameValuePair
        Public Property name As String
        Public Property value As String
        ''' <summary>
        ''' order records a sequence number separately from the element's position in the list.
        ''' </summary>
        Public Property order As Integer
    End Class
    <Serializable()> Public Class rowObject
        ''' <summary>
        ''' rowId is a Long, unlike the Integer ids used by the other classes.
        ''' </summary>
        Public Property rowId As Long
        Public Property columns As List(Of nameValuePair)
        Public Property files As List(Of gdFileInfo)
    End Class
    <Serializable()> Public Class libraryItemRowsResponse
        Public Property rows As List(Of rowObject)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    ''' <summary>
    ''' baseUrl and fileNames are separate members; isFullyLoaded is a stored flag.
    ''' </summary>
    <Serializable()> Public Class previewResult
        Public Property baseUrl As String
        Public Property fileNames As List(Of String)
        Public Property isFullyLoaded As Boolean
    End Class
    <Serializable()> Public Class fullPreviewResponse
        Public Property value As previewResult
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    <Serializable()> Public Class chatMessage
        Public Property messageId As Integer
        Public Property companyId As Integer
        Public Property fromUserId As Integer
        Public Property toUserId As Integer
        Public Property message As String
        ''' <summary>
        ''' attachedFileIds and attachedFileInfo are parallel but independent, so their counts can
        ''' differ.
        ''' </summary>
        Public Property attachedFileIds As List(Of Integer)
        Public Property messageDate As DateTime
        Public Property attachedFileInfo As List(Of gdFileInfo)
    End Class
    <Serializable()> Public Class chatSingleMessageResponse
        Public Property message As chatMessage
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    ''' <summary>
    ''' Its two properties have the same types as libraryItem.libraryItemId and
    ''' libraryItemField.name.
    ''' </summary>
    <Serializable()> Public Class libraryItemDeniedField

        Public Property libraryItemId As Integer

        Public Property fieldName As String

    End Class
End Namespace
