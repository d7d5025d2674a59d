<System.Serializable()> _
Public Class formulario

    Public Enum propertyNames
        idFormulario = 0
        empresaId = 1
        campos = 2
    End Enum

    Public Property nombre As String
        Get
            Dim found = campos.Find(Function(x) x.titulo <> "")

            If Not found Is Nothing Then
                Return found.titulo
            Else

                ' Si no hay un titulo

                If campos.Count > 0 Then
                    Dim text As String = campos(0).pregunta + campos(0).parrafo

                    If text.Length > 20 Then
                        Return text.Substring(0, 20)
                    Else
                        Return text
                    End If
                Else
                    ' Si no hay campos
                    Return "Formulario"
                End If
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property eliminado As Boolean = False

    Public Property idFormulario As Integer

    Public Property empresaId As Integer

    Public Property campos As List(Of camposFormulario)

    Public Property numeroPreguntas As Integer
        Get
            Return campos.FindAll(Function(x) x.pregunta <> "").Count()
        End Get

        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property md5 As String
        Get
            Dim text As String = Me.ToString()
            Return IxneNix.md5Class.GetMd5Hash(text)
        End Get
    End Property

    Public ReadOnly Property formHash As String
        Get
            Dim total As String = ""

            For Each item As IxneNix.camposFormulario In campos
                total += item.ToString()
            Next

            Return IxneNix.md5Class.GetMd5Hash(total)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim total As String = idFormulario.ToString() & " --- " & empresaId.ToString() & " --- "

        For Each item As IxneNix.camposFormulario In campos
            total += item.ToString() & "/"
        Next

        Return total
    End Function
End Class
