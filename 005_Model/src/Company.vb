<Serializable()>
Public Class CompanyOptions
    Public Property licenceMode As Integer
    Public Property demoModeStart As DateTime
    Public Property demoModeDaysRemaining As Integer
    Public Property demoModeExpired As Boolean
    Public Property licenceIsValid As Boolean
    Public Property licenceTabletLimit As Integer
    Public Property licenceSignatureLimitPerMonth As Integer

End Class
''' <summary>
''' Marked Serializable so formatters such as BinaryFormatter can persist it. The nested
''' CompanyOptions must keep its own Serializable mark, or serializing a Company throws.
''' </summary>
<Serializable()>
Public Class Company
    Public Property options As CompanyOptions
    Public Property idCompany As Integer
    Public Property name As String
    Public Property mail As String
    Public Property contactMails As String
    Public Property CIF As String
    Public Property idDistributor As Integer
    Public Property passwordHash As String
    Public Property passwordSalt As String

End Class
