<System.Serializable()> _
Public Class camposFormulario


    Public Property titulo As String
    Public Property parrafo As String
    Public Property pregunta As String
    Public Property esRespuestaMultiple As Boolean
    Public Property esRespuestaMultipleNoExclusiva As Boolean
    Public Property esRespuestaTexto As Boolean
    Public Property esRespuestaBool As Boolean
    Public Property esRespuestaFecha As Boolean
    Public Property esRespuestaInteger As Boolean
    Public Property respuestaMultipleStr As String

    Public Property respuestaMultiple As List(Of String)
        Get
            If respuestaMultipleStr = "" Then
                Return New List(Of String)()
            Else
                Return respuestaMultipleStr.Split("$"c).ToList()
            End If

        End Get
        Set(ByVal value As List(Of String))

        End Set
    End Property

    Public Overrides Function ToString() As String
        Return titulo + parrafo + pregunta + esRespuestaMultiple.ToString() + esRespuestaMultipleNoExclusiva.ToString() + esRespuestaTexto.ToString() + esRespuestaBool.ToString() + respuestaMultipleStr
    End Function

    Public Property idPregunta As String
        Get
            Return IxneNix.md5Class.GetMd5Hash(ToString())
        End Get
        Set(ByVal value As String)

        End Set
    End Property
End Class
