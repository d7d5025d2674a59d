' Holds one patient's copy of a form: the formulario definition, the answers given and sent and
' received flags, all serializable. Each respuestas item answers one question, linked by
' idPregunta to the field's computed idPregunta, and keeps its value in the member that fits the
' question type.
Imports System.Xml.Serialization

<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class formulariosPacienteObj

    Private _respuestas As List(Of respuestas)
    Private _enviado As Boolean
    Private _recibido As Boolean
    Private _formulario As formulario

    <Runtime.Serialization.DataMember()> Public Property respuestas() As List(Of respuestas)
        Set(value As List(Of respuestas))
            _respuestas = value
        End Set
        Get
            ' Created on first read, so the PDF builder can search it even when none was set or
            ' deserialized.
            If _respuestas Is Nothing Then
                _respuestas = New List(Of respuestas)
            End If
            Return _respuestas
        End Get
    End Property

    <Runtime.Serialization.DataMember()> Public Property enviado As Boolean
        Get
            Return _enviado
        End Get
        Set(value As Boolean)
            _enviado = value
        End Set
    End Property

    <Runtime.Serialization.DataMember()> Public Property recibido As Boolean
        Get
            Return _recibido
        End Get
        Set(value As Boolean)
            _recibido = value
        End Set
    End Property

    <Runtime.Serialization.DataMember()> Public Property formulario As formulario
        Get
            Return _formulario
        End Get
        Set(value As formulario)
            _formulario = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' List ToString yields the type name, not the answers.
        Return Me.respuestas.ToString
    End Function

    Public Enum propertyNames
        idFormularioPaciente
        idFormulario
        idPaciente
        respuestas
    End Enum

End Class


<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class respuestas

    Public Sub New()
        ' An answer with no number set holds -1 rather than 0.
        numero = -1
    End Sub

    <Runtime.Serialization.DataMember()> Property idPregunta As String
    ''' <summary>
    ''' Read as day/month/year separated by "/".
    ''' </summary>
    <Runtime.Serialization.DataMember()> Property fechaDDMMAA As String
    <Runtime.Serialization.DataMember()> Property numero As Integer
    <Runtime.Serialization.DataMember()> Property texto As String
    <Runtime.Serialization.DataMember()> Property multiple As List(Of String)
    <Runtime.Serialization.DataMember()> Property respuestaBool As String

End Class
