Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Public Class serializer
    ''' <summary>
    ''' Nothing and empty strings are serialized as "", so stringToObject returns "" for them rather
    ''' than Nothing; the result is the BinaryFormatter payload as Base64 text.
    ''' </summary>
    Public Shared Function objectToString(value As Object) As String
        Try
            Dim bf As New BinaryFormatter()
            Using ms As New MemoryStream()
                If value Is Nothing OrElse (value.GetType().Name = "String" AndAlso value = Nothing) Then
                    value = ""
                End If
                bf.Serialize(ms, value)
                Return Convert.ToBase64String(ms.ToArray())
            End Using
        Catch ex As System.Exception
            ' A value that cannot be serialized is the caller's error, not an empty value.
            Throw
        End Try
    End Function

    Public Shared Function stringToObject(value As String) As Object
        ' Spaces are turned back into plus signs before decoding, because Base64 text passed
        ' through URL query decoding can have its '+' characters turned into spaces.
        Dim b() As Byte = Convert.FromBase64String(value.Replace(" ", "+"))
        Dim memStream As MemoryStream = New MemoryStream()
        memStream.Write(b, 0, b.Length)
        Dim bformatter As BinaryFormatter = New BinaryFormatter()
        Using (memStream)
            ' Write leaves the position at the end of the stream, so it is rewound before
            ' Deserialize reads from the start.
            memStream.Position = 0
            Return bformatter.Deserialize(memStream)
        End Using
    End Function
End Class
