''' <summary>
''' Plain data holder for a name, download URL, Version, md5 string and changelog, with no logic of
''' its own.
''' </summary>
Public Class updateInfo

    Public Property name As String
    Public Property downloadUrl As String
    Public Property version As Version
    Public Property md5 As String
    Public Property changelog As String
End Class
