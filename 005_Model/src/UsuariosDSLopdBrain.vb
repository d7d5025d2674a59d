Imports DAL

Public Class UsuariosDSLopdBrain
    Private _usrs As Model.usuarios

    Public Property usrs As usuarios
        Get
            Return _usrs
        End Get
        Set(value As usuarios)
            _usrs = value
        End Set
    End Property

    ''' <summary>
    ''' Creating usuarios here means getUser and passwordIsValid have a list to query right after
    ''' construction.
    ''' </summary>
    Public Sub New()
        _usrs = New usuarios
    End Sub


    ''' <summary>
    ''' Returns the first entry _usrs.list gives for UserCod equal to userCod. When indexing fails,
    ''' as on an empty result, or anything else throws, the caller gets Nothing.
    ''' </summary>
    Public Overloads Function getUser(ByVal userCod As String) As Model.UsuarioDSLopd
        Try
            Return _usrs.list(New selectCondition("UserCod", selectCondition.operatorEnum.equals, userCod))(0)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' True when the list for both the UserCod and UserPwd equality conditions has at least one
    ''' entry; any exception yields False.
    ''' </summary>
    Public Function passwordIsValid(ByVal userCod As String, ByVal userPwd As String) As Boolean
        Try
            Return _usrs.list(New selectCondition("UserCod", selectCondition.operatorEnum.equals, userCod), New selectCondition("UserPwd", selectCondition.operatorEnum.equals, userPwd)).Count > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
