Imports System.Web.Script.Serialization
Namespace API
''' <summary>
''' Carries one company together with a success flag and error message text.
''' </summary>
<Serializable()>
Public Class CompanyResponse

    Public Property company As Company
    Public Property errorMessage As String
    Public Property success As Boolean
End Class
End Namespace
