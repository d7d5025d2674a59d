''' <summary>
''' Puts the given percentage into ProgressBar1 and closes the form when setProgress receives
''' exactly 100.
''' </summary>
Public Class downloadProgress

    Public Sub setProgress(percent As Integer)
        Me.ProgressBar1.Value = percent
        If percent = 100 Then
            Me.Close()
        End If
    End Sub


End Class
