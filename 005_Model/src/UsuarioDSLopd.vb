Imports System.Runtime.Serialization

''' <summary>
''' Data contract for one user row, serialized over WCF. UserCod holds the user's mail used as
''' login name, and UserPwd the password value stored in the UserPwd column.
''' </summary>
<DataContract(), Serializable()> _
Public Class UsuarioDSLopd

    Private _UserCod As String
    ''' <summary>
    ''' User email as user name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property UserCod As String
        Get
            Return _UserCod
        End Get
        Set(value As String)
            _UserCod = value
        End Set
    End Property

    Private _UserPwd As String
    ''' <summary>
    ''' Password
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property UserPwd As String
        Get
            Return _UserPwd
        End Get
        Set(value As String)
            _UserPwd = value
        End Set
    End Property

End Class
