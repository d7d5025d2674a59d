' Defines the serializable form model: a formulario holds an ordered list of camposFormulario,
' each a heading, a paragraph or a question with answer-type flags. Name, question count and
' hashes are computed from that list and have empty setters, so they are written when serialized
' but ignored when read back. Each field's idPregunta is a hash of its own content, which is how
' answers are tied to questions, so editing a field changes its identity.
Imports System.Xml.Serialization

<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class formulario

    Private _idFormulario As Integer
    Private _campos As List(Of camposFormulario)

    ''' <summary>
    ''' Computed from campos on every read; the setter discards its value.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Property nombre As String
        Get
            ' In VB a Nothing titulo compares equal to "", so untitled fields are skipped. Without
            ' any title, the first 20 characters of the first field's pregunta plus parrafo are
            ' used, e.g. "¿Tiene usted alergias?" becomes "¿Tiene usted alergia".
            Dim campoTitulo As camposFormulario = campos.Find(Function(x) x.titulo <> "")
            If campoTitulo IsNot Nothing Then
                Return campoTitulo.titulo
            Else
                If campos.Count > 0 Then
                    Dim input As String = campos(0).pregunta & campos(0).parrafo
                    If input.Length > 20 Then
                        Return input.Substring(0, 20)
                    Else
                        Return input
                    End If
                Else
                    Return "Formulario"
                End If
            End If
        End Get
        Set(value As String)
        End Set
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property idFormulario() As Integer
        Set(value As Integer)
            _idFormulario = value
        End Set
        Get
            Return _idFormulario
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property campos() As List(Of camposFormulario)
        Set(value As List(Of camposFormulario))
            _campos = value
        End Set
        Get
            Return _campos
        End Get
    End Property


    <Runtime.Serialization.DataMember()> _
    Public Property numeroPreguntas As Integer
        Get
            ' Headings and paragraphs are not counted; the setter discards input.
            Return campos.FindAll(Function(x) x.pregunta <> "").Count
        End Get
        Set(value As Integer)
            'nothing
        End Set
    End Property


    Public ReadOnly Property md5 As String
        Get
            ' Hashes ToString, which includes idFormulario, so identical fields under different
            ' ids give different values.
            Return settingsCS.md5Class.GetMd5Hash(Me.ToString)
        End Get
    End Property

    Public ReadOnly Property formHash As String
        Get
            ' Only field strings, with no form id and no separators, so copying the same fields to
            ' another form keeps this value.
            Dim reallyBigString As String = ""
            For Each campo As camposFormulario In campos
                reallyBigString += campo.ToString
            Next
            Return settingsCS.md5Class.GetMd5Hash(reallyBigString)
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Form id, then each field's string followed by a slash, e.g. id 7 with fields "A" and "B"
        ' gives "7A/B/".
        Dim stringResult As String = idFormulario.ToString
        For Each campo As camposFormulario In campos
            stringResult &= campo.ToString & "/"
        Next
        Return stringResult
    End Function


    Public Enum propertyNames
            idFormulario
            empresaId
            campos
        End Enum

End Class

<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class camposFormulario
    Private _titulo As String
    Private _parrafo As String
    Private _pregunta As String
    Private _esRespuestaMultiple As Boolean
    Private _esRespuestaMultipleNoExclusiva As Boolean
    Private _esRespuestaTexto As Boolean
    Private _esRespuestaBool As Boolean
    Private _esRespuestaFecha As Boolean
    Private _esRespuestaInteger As Boolean
    ''' <summary>
    ''' Choices for multiple-answer questions as one "$"-separated string.
    ''' </summary>
    Private _respuestaMultipleStr As String

    <Runtime.Serialization.DataMember()> _
    Public Property titulo() As String
        Set(value As String)
            _titulo = value
        End Set
        Get
            Return _titulo
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property parrafo() As String
        Set(value As String)
            _parrafo = value
        End Set
        Get
            Return _parrafo
        End Get
    End Property

    <Runtime.Serialization.DataMember()>
    Public Property pregunta() As String
        Set(value As String)
            _pregunta = value
        End Set
        Get
            Return _pregunta
        End Get
    End Property


    <Runtime.Serialization.DataMember()> _
    Public Property esRespuestaMultiple() As Boolean
        Set(value As Boolean)
            _esRespuestaMultiple = value
        End Set
        Get
            Return _esRespuestaMultiple
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property esRespuestaMultipleNoExclusiva() As Boolean
        Set(value As Boolean)
            _esRespuestaMultipleNoExclusiva = value
        End Set
        Get
            Return _esRespuestaMultipleNoExclusiva
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property esRespuestaTexto() As Boolean
        Set(value As Boolean)
            _esRespuestaTexto = value
        End Set
        Get
            Return _esRespuestaTexto
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property esRespuestaBool() As Boolean
        Set(value As Boolean)
            _esRespuestaBool = value
        End Set
        Get
            Return _esRespuestaBool
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property esRespuestaFecha() As Boolean
        Set(value As Boolean)
            _esRespuestaFecha = value
        End Set
        Get
            Return _esRespuestaFecha
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property esRespuestaInteger() As Boolean
        Set(value As Boolean)
            _esRespuestaInteger = value
        End Set
        Get
            Return _esRespuestaInteger
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property respuestaMultipleStr() As String
        Set(value As String)
            _respuestaMultipleStr = value
        End Set
        Get
            Return _respuestaMultipleStr
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Property respuestaMultiple() As List(Of String)
        Set(value As List(Of String))

        End Set
        Get
            ' A trailing separator yields an empty last item, e.g. "Sí$No$" gives "Sí", "No", "",
            ' which is why the PDF code skips empty choices. Nothing or "" gives an empty list;
            ' the setter ignores assignments.
            If respuestaMultipleStr = "" Then
                Return New List(Of String)
            End If
            Return respuestaMultipleStr.Split("$"c).ToList
        End Get
    End Property

    ''' <summary>
    ''' esRespuestaFecha and esRespuestaInteger are not included, so fields differing only in those
    ''' flags produce the same string and the same idPregunta.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return titulo & parrafo & pregunta & esRespuestaMultiple.ToString _
            & esRespuestaMultipleNoExclusiva.ToString & esRespuestaTexto.ToString _
            & esRespuestaBool.ToString & respuestaMultipleStr
    End Function

    ''' <summary>
    ''' Recomputed on every read; any change to the field's text, flags or choices gives a new id,
    ''' and answers stored with the old id no longer match.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Property idPregunta As String
        Get
            Return settingsCS.md5Class.GetMd5Hash(Me.ToString)
        End Get
        Set(value As String)
            'nothing
        End Set
    End Property
End Class
