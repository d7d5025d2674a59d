''' <summary>
''' One questionnaire field. Every answer-type flag starts False, so a new field has no answer type
''' until one is set.
''' </summary>
Public Class campo
    Public Property titulo As String
    Public Property parrafo As String
    Public Property pregunta As String
    Public Property esRespuestaMultiple As Boolean = False
    Public Property esRespuestaMultipleNoExclusiva As Boolean = False
    Public Property esRespuestaTexto As Boolean = False
    Public Property esRespuestaBool As Boolean = False 'no hace falta ponerlo xq es exclusiva de multiples solo hay una
    Public Property respuestaMultipleStr As String 'solo para multiple
    Public Property esRespuestaFecha As Boolean = False
    Public Property esRespuestaInteger As Boolean = False
End Class
