Namespace API_GARRITO
    ''' <summary>
    ''' Binary serialization stores the hidden backing field of each auto-property by name. Renaming
    ''' a property in any class here therefore breaks reading data that was serialized before the
    ''' rename. Every property type must also be serializable for this attribute to work.
    ''' </summary>
    <Serializable()> Public Class publicLinkForEndUser
        Public Property linkId As String
        ''' <summary>
        ''' List properties have no initialiser and stay Nothing until assigned. Check them before
        ''' iterating or adding, and do the same in every class here.
        ''' </summary>
        Public Property fileIds As List(Of Integer)
        Public Property files As List(Of gdFileInfo)
        Public Property isPasswordProtected As Boolean
        Public Property passwordOK As Boolean
        Public Property expires As Boolean
        Public Property hasExpired As Boolean
        ''' <summary>
        ''' DateTime is a value type, so a date that was never set reads as DateTime.MinValue, not
        ''' Nothing.
        ''' </summary>
        Public Property expiryDate As DateTime
        Public Property message As String
        Public Property senderName As String
        Public Property attemptsLeft As Integer
        Public Property attempts As Integer
        Public Property enabled As Boolean
        Public Property userImageInBase64 As String
    End Class
    <Serializable()> Public Class publicLinkForEndUserResponse
        Public Property value As publicLinkForEndUser
        Public Property errorMessage As String
        ''' <summary>
        ''' A new instance starts with success False, so a reply counts as failed until success is
        ''' set to True.
        ''' </summary>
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
    <Serializable()> Public Class OCRPosition
        Public Property page As Integer
        Public Property x As Double
        Public Property y As Double
        Public Property width As Double
        Public Property height As Double
    End Class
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
        Public Property order As Integer
    End Class
    <Serializable()> Public Class rowObject
        ''' <summary>
        ''' rowId is Long, unlike the Integer ids elsewhere, so copying it into an Integer can
        ''' overflow.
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
        Public Property attachedFileIds As List(Of Integer)
        Public Property messageDate As DateTime
        Public Property attachedFileInfo As List(Of gdFileInfo)
    End Class
    <Serializable()> Public Class chatSingleMessageResponse
        Public Property message As chatMessage
        Public Property errorMessage As String
        Public Property success As Boolean
    End Class
    <Serializable()> Public Class libraryItemDeniedField

        Public Property libraryItemId As Integer

        Public Property fieldName As String

    End Class
End Namespace
