' Serializable data holders for an API layer: shared file links, the view of a link shown to its
' recipient, file notifications, document types, previews, chat messages and users. None of these
' classes holds logic; each is a set of auto-implemented properties. Each response class pairs one
' payload with errorMessage and success. Several classes carry file ids next to a list of
' gdFileInfo, so ids and file details travel side by side.
Namespace API

    ''' <summary>
    ''' The Serializable attribute lets serializers that honour it, such as BinaryFormatter, persist
    ''' the compiler-generated backing fields of these auto-properties.
    ''' </summary>
    <Serializable()> _
    Public Class publicLink
        Public Property linkId As String
        ''' <summary>
        ''' Nothing here keeps fileIds and files consistent with each other; whoever fills the
        ''' object has to.
        ''' </summary>
        Public Property fileIds As List(Of Integer)
        Public Property passwordHash As String
        Public Property creationDate As Date
        Public Property expiryDate As Date
        Public Property fromUserId As Integer
        Public Property fromCompanyId As Integer
        Public Property message As String
        Public Property attempts As Integer
        Public Property signature As String
        Public Property files As List(Of gdFileInfo)
        Public Property history As List(Of report_publicLink_clientRow)
        Public Property mailsHistory As List(Of reportFileRow)
        ''' <summary>
        ''' The empty parameterless constructor leaves every List property as Nothing, every Date as
        ''' Date.MinValue and every Integer as 0 until a caller assigns them.
        ''' </summary>
        Sub New()
        End Sub

    End Class

    <Serializable()> _
    Public Class publicLinkResponse
        Public Property value As publicLink
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class


    <Serializable()> _
    Public Class publicLinkForEndUser
        Public Property linkId As String
        Public Property fileIds As List(Of Integer)
        Public Property files As List(Of gdFileInfo)
        Public Property isPasswordProtected As Boolean
        Public Property passwordOK As Boolean
        ''' <summary>
        ''' expires and hasExpired are independent Booleans, so a link can report an expiryDate
        ''' while expires is False.
        ''' </summary>
        Public Property expires As Boolean
        Public Property hasExpired As Boolean
        Public Property expiryDate As Date
        Public Property message As String
        Public Property senderName As String
        ''' <summary>
        ''' attemptsLeft and attempts are separate fields with no computed relation between them.
        ''' </summary>
        Public Property attemptsLeft As Integer
        Public Property attempts As Integer
        Public Property enabled As Boolean
        ''' <summary>
        ''' The image travels as a Base64 string so it can be embedded in text formats such as JSON.
        ''' </summary>
        Public Property userImageInBase64 As String
    End Class

    <Serializable()> _
    Public Class publicLinkForEndUserResponse
        Public Property value As publicLinkForEndUser
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class


    <Serializable()> _
    Public Class metadataListResponse
        Public Property metadata As List(Of gdFileInfo)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class

    <Serializable()> _
    Public Class fileNotificationSettings
        Public Property dummy As Integer
    End Class

    <Serializable()> _
    Public Class fileNotification
        ''' <summary>
        ''' The notification references a file only by fromFileId and fileName, not by a gdFileInfo.
        ''' </summary>
        Public Property fromFileId As Integer
        Public Property fromCompanyId As Integer
        Public Property forUserMail As String
        Public Property notificationDate As Date
        Public Property message As String
        Public Property notificationSettings As fileNotificationSettings
        Public Property daysRemaining As Integer
        Public Property fileName As String
    End Class


    <Serializable()> _
    Public Class fileNotificationResponse
        Public Property notification As fileNotification
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class

    <Serializable()> _
    Public Class fileNotificationListResponse
        Public Property notifications As List(Of fileNotification)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class

    <Serializable()> _
    Public Class documentTypesResponse
        Public Property value As List(Of documentType)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class

    <Serializable()> _
    Public Class documentTypeResponse
        Public Property docType As documentType
        ''' <summary>
        ''' The list is typed as Object, so element types are not fixed by this class and can differ
        ''' between entries.
        ''' </summary>
        Public Property values As List(Of Object)
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class


    <Serializable()> _
    Public Class previewResult
        Public Property baseUrl As String
        ''' <summary>
        ''' fileNames holds names only; they are meant to be combined with baseUrl to form full
        ''' locations.
        ''' </summary>
        Public Property fileNames As List(Of String)
        ''' <summary>
        ''' isFullyLoaded lets a result be returned before every preview page is listed in
        ''' fileNames.
        ''' </summary>
        Public Property isFullyLoaded As Boolean
    End Class

    <Serializable()> _
    Public Class fullPreviewResponse
        Public Property value As previewResult
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class

    <Serializable()> _
    Public Class chatMessage
        Public Property messageId As Integer
        Public Property companyId As Integer
        Public Property fromUserId As Integer
        Public Property toUserId As Integer
        Public Property message As String
        Public Property attachedFileIds As List(Of Integer)
        Public Property messageDate As Date

        ''' <summary>
        ''' attachedFileInfo sits beside attachedFileIds, so a message can carry ids alone or ids
        ''' with details.
        ''' </summary>
        Public Property attachedFileInfo As List(Of gdFileInfo)
    End Class

    <Serializable()> _
    Public Class chatSingleMessageResponse
        Public Property message As chatMessage
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class

    <Serializable()> _
    Public Class userCommonOptions
        Public Property webVersion As String
    End Class

    <Serializable()> _
    Public Class user
        Public Property idUser As Integer
        Public Property mail As String
        Public Property passwordHash As String
        Public Property name As String
        Public Property phoneNumber As String
        Public Property options As userCommonOptions
        Public Property defaultCompany As Integer
        Public Property isValidatedThroughEmailConfirmation As Boolean
        Public Property creationDate As Date
        ''' <summary>
        ''' Like userImageInBase64 on the link view, the avatar is stored inline as a Base64 string
        ''' rather than as a reference.
        ''' </summary>
        Public Property avatarImgInBase64 As String
    End Class
End Namespace
