' Serializable record of a chat between two user ids in a company, with the last activity time and
' the recipient's user record.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class chatConversation

        Public Property companyId As Integer

        Public Property fromUserId As Integer

        Public Property toUserId As Integer

        Public Property lastActivityDate As DateTime

        Public Property recipientUserInfo As user

    End Class
End Namespace
