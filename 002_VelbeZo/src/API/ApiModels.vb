' Serializable data classes for the API layer, holding values without logic of their own. Most
' response classes pair a payload with an errorMessage string and a success flag. The other
' classes model distributors as a tree, tokens, signed-document hashes, patient forms with their
' questions and answers, and tablets. No class checks that its fields agree with one another.
Namespace API
<Serializable>
Public Class basicResponse
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable>
Public Class integerResponse
    Public Property value As Integer
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable>
Public Class ListOfIntegerResponse
    Public Property value As List(Of Integer)
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable>
Public Class Distributor
    Public Property Companies As List(Of Company)
    Public Property idDistributor As Integer
    Public Property name As String
    Public Property CIF As String
    Public Property mail As String
    Public Property contactMails As String
    Public Property parentDistributor As Integer
    Public Property childDistributors As List(Of Distributor)
    Public Property logoBase64 As String
    Public Property enabled As Boolean
    Public Property other As DistributorOtherInfo
End Class

<Serializable>
Public Class DistributorResponse
    Public Property distributor As Distributor
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable>
Public Class DistributorsResponse
    Public Property distributors As List(Of Distributor)
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable>
Public Class tokenResponse
    Public Property token As Token
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable>
Public Class stringResponse
    Public Property value As String
    Public Property errorMessage As String
    Public Property success As Boolean
End Class

<Serializable>
Public Class DistributorOtherInfo
    Public Property dummyDistributorOtherInfo As String

End Class

<Serializable>
Public Class Token
    Public Property idToken As Integer
    Public Property token As String
    Public Property userId As String
    Public Property generated As DateTime
    Public Property idDistributor As Integer
    Public Property idCompany As Integer
    Public Property company As Company
    Public Property idAlternativeLogin As Integer
    Public Property isAlternativeToken As Boolean
    Public Property isDistributorToken As Boolean
End Class

<Serializable>
Public Class SignedDocumentHash
    ''' <summary>
    ''' Auto-properties get compiler-generated backing fields, but this one is declared by hand, so
    ''' field-based serializers store it under this name and renaming it changes the serialized
    ''' form.
    ''' </summary>
    Private _SignedDocumentHash As String

    Public Property OriginalDocumentHash As String
    ''' <summary>
    ''' Reads and writes _SignedDocumentHash unchanged, with no validation.
    ''' </summary>
    Public Property mk As String
        Get
            Return _SignedDocumentHash
        End Get
        Set(value As String)
            _SignedDocumentHash = value
        End Set
    End Property
    Public Property userId As String
    Public Property SignatureDate As DateTime
End Class

<Serializable>
Public Class formulariosPacienteObj
    Public Property respuestas As List(Of respuestas)
    Public Property enviado As Boolean
    Public Property recibido As Boolean
    Public Property formulario As formulario
End Class

<Serializable>
Public Class formulario
    Public Property nombre As String
    Public Property idFormulario As Integer
    Public Property campos As List(Of camposFormulario)
    ''' <summary>
    ''' Stored on its own, so it can differ from the number of entries in campos.
    ''' </summary>
    Public Property numeroPreguntas As Integer
End Class

<Serializable>
Public Class respuestas
    Public Property idPregunta As String
    ''' <summary>
    ''' Kept as plain text; nothing here checks the date format.
    ''' </summary>
    Public Property fechaDDMMAA As String
    Public Property numero As Integer
    Public Property texto As String
    Public Property multiple As List(Of String)
    ''' <summary>
    ''' A String rather than a Boolean.
    ''' </summary>
    Public Property respuestaBool As String
End Class

<Serializable>
Public Class camposFormulario
    Public Property titulo As String
    Public Property parrafo As String
    Public Property pregunta As String
    Public Property esRespuestaMultiple As Boolean
    ''' <summary>
    ''' The answer-type flags are independent booleans, so more than one can be true at the same
    ''' time.
    ''' </summary>
    Public Property esRespuestaMultipleNoExclusiva As Boolean
    Public Property esRespuestaTexto As Boolean
    Public Property esRespuestaBool As Boolean
    Public Property esRespuestaFecha As Boolean
    Public Property esRespuestaInteger As Boolean
    ''' <summary>
    ''' Both the string form and the list form of the choices are kept, and neither is derived from
    ''' the other.
    ''' </summary>
    Public Property respuestaMultipleStr As String
    Public Property respuestaMultiple As List(Of String)
    Public Property idPregunta As String
End Class

<Serializable>
Public Class Tablet
    Public Property idTablet As Integer
    Public Property userMail As String
    Public Property tabletName As String
    Public Property appVersion As String
    Public Property deviceToken As String
    Public Property lastActiveDate As DateTime
    Public Property active As Boolean
End Class

<Serializable>
Public Class formResponse
    Public Property userForm As formulariosPacienteObj
    Public Property errorMessage As String
    Public Property success As Boolean
End Class
End Namespace
