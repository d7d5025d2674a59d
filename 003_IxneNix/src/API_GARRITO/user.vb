' Serializable user profile record: id, mail, name, phone, a password hash string, default company
' id, email validation flag, creation date, base64 avatar, and nested option flags.
Namespace API_GARRITO
    <System.Serializable()> _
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

        Public Property avatarImgInBase64 As String

    End Class
End Namespace
