Namespace cryptoLib
''' <summary>
''' Progress of a Crypto operation: when it started, its last step, bytes done of the total, the
''' file it wrote, and Cancel, which a handler sets to stop it.
''' </summary>
Public Class CryptoEventArgs
    Inherits EventArgs
    Implements IDisposable

    Friend Property StartTimeInternal As Date
    Friend Property EndTimeInternal As Date
    Friend Property BytesTotalInternal As Long
    Friend Property BytesDoneInternal As Long

    Public Property Cancel As Boolean
    Public Property filePath As String

    Public ReadOnly Property StartTime As Date
        Get
            Return StartTimeInternal
        End Get
    End Property

    Public ReadOnly Property EndTime As Date
        Get
            Return EndTimeInternal
        End Get
    End Property

    Public ReadOnly Property BytesTotal As Long
        Get
            Return BytesTotalInternal
        End Get
    End Property

    Public ReadOnly Property BytesDone As Long
        Get
            Return BytesDoneInternal
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
End Namespace
