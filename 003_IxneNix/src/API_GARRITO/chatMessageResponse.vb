' Serializable response carrying a list of chat messages, a success flag and an error message.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class chatmessageResponse

        Public Property messages As List(Of chatMessage)

        Public Property errorMessage As String

        Public Property success As Boolean

    End Class
End Namespace
