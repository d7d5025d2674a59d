' Wrapper over API.login that requests and checks tokens, passing the fixed arguments "web", "ES"
' and False. Any exception becomes an empty token or False.
Imports settingsCS

Public Class zaldafen
    Public Function requestToken(user As String, _
                                 password As String, _
                                 pcId As String) As String
        Try
            Dim oLogin As New API.login
            Return oLogin.requestToken(user, _
                                       password, _
                                       pcId, _
                                       "web", _
                                       "ES", _
                                       False).value

        Catch ex As Exception
            ' Failures are logged and then returned as an empty string, so callers must treat ""
            ' as no token.
            log.Anotacion("Error en requestToken zaldafen:")
            log.Anotacion(ex)
            Return ""
        End Try
    End Function

    Public Function tokenIsValid(token As String, _
                                 pcId As String) As Boolean
        Try
            Dim oLogin As New API.login
            Return oLogin.tokenIsValid(token, pcId, "ES", False).success
        Catch ex As Exception
            ' This path logs nothing, and any failure counts as an invalid token.
            Return False
        End Try
    End Function
End Class
