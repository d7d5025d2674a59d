' Serializable response carrying a list of chat conversations, a success flag and an error
' message.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class chatconversationResponse

        Public Property conversations As List(Of chatConversation)

        Public Property errorMessage As String

        Public Property success As Boolean

    End Class
End Namespace
