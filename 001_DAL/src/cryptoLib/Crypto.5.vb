Imports System.Security.Cryptography

Namespace cryptoLib
Partial Public Class Crypto
    Implements IDisposable


#Region "generales"
    Private Function CSSfileImage(ByVal extension As String) As String

        'antes de nada pasar a minusculas
        extension = extension.ToLower

        Select Case extension

            Case ".doc"
                Return "tipoWord2.gif"
            Case ".docx"
                Return "tipoWord2.gif"
            Case ".xls"
                Return "tipoExcel2.gif"
            Case ".xlsx"
                Return "tipoExcel2.gif"
            Case ".ppt"
                Return "tipoppt2.gif"
            Case ".pptx"
                Return "tipoppt2.gif"
            Case ".mdb"
                Return "tipoAccess2.gif"
            Case ".mdbx"
                Return "tipoAccess2.gif"
            Case ".zip"
                Return "tipoZip2.gif"
            Case ".rar"
                Return "tipoZip2.gif"
            Case ".ace"
                Return "tipoZip2.gif"
            Case ".7z"
                Return "tipoZip2.gif"
            Case ".mov"
                Return "tipoMov2.gif"
            Case ".avi"
                Return "tipoMov2.gif"
            Case ".mp4"
                Return "tipoMov2.gif"
            Case ".wmv"
                Return "tipoMov2.gif"
            Case ".rtf"
                Return "tipoRtf2.gif"
            Case ".txt"
                Return "tipoRtf2.gif"
            Case ".pdf"
                Return "tipoPdf2.gif"
            Case ".gif"
                Return "tipoImg2.gif"
            Case ".jpg"
                Return "tipoImg2.gif"
            Case ".png"
                Return "tipoImg2.gif"
            Case ".jpeg"
                Return "tipoImg2.gif"
            Case ".tiff"
                Return "tipoImg2.gif"
            Case ".bmp"
                Return "tipoImg2.gif"
            Case ".psd"
                Return "tipoImg2.gif"

            Case Else
                Return "tipoFile2.gif"
        End Select
    End Function

    Private Function getFileLengthString(ByVal lengthInBytes As Double) As String
        Dim value As Double = lengthInBytes
        Dim scale As Integer = 0

        'valoro si es bytes, tendria que devolver bytes
        'hasta 1024 bytes no entro (1KB)
        While ((value > 1024) And (scale < 4))
            value = value / 1024
            scale += 1
        End While

        Dim unidad As String = "Bytes"

        Select Case scale

            Case 1
                unidad = "KB"
            Case 2
                unidad = "MB"
            Case 3
                unidad = "GB"
            Case 4
                unidad = "TB"

        End Select

        'recortar los decimales
        Dim res = value.ToString

        Try
            If res.Contains(",") Then
                res = res.Remove(res.IndexOf(",") + 3)
            End If
        Catch ex As Exception
            'menos de dos decimales
        End Try
        Dim resultado As String = res & " " & unidad

        Return resultado


    End Function

#End Region

    ''' <summary>
    ''' Creates a new instance of the Crypto class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Disposes of this Crypto instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose

        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

    ''' <summary>
    ''' Disposes of this Crypto instance.
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

    End Sub

    ''' <summary>
    ''' Occurs when the crypto operation has changed.
    ''' </summary>
    ''' <param name="sender">The object that raised the event.</param>
    ''' <param name="e">A CryptoEventArgs object containing information about the event.</param>
    ''' <remarks></remarks>
    Public Event CryptoProgress(ByVal sender As Object, ByVal e As CryptoEventArgs)

    ''' <summary>
    ''' Occurs when the crypto operation is completed.
    ''' </summary>
    ''' <param name="sender">The object that raised the event.</param>
    ''' <param name="e">A CryptoEventArgs object containing information about the event.</param>
    ''' <remarks></remarks>
    Public Event CryptoCompleted(ByVal sender As Object, ByVal e As CryptoEventArgs)

End Class
End Namespace
