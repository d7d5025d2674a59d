Public Class MyWebClient
    Inherits System.Net.WebClient

    Public Sub New()
    End Sub

    Protected Overrides Function GetWebRequest(ByVal uri As Uri) As System.Net.WebRequest

        Dim request = MyBase.GetWebRequest(uri)

        request.Timeout = 86400000

        Return request

    End Function
End Class
