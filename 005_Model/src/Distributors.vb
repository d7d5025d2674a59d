Imports DAL

''' <summary>
''' Column definitions for Distributor rows. Column names equal the Distributor property names
''' that are stored. The "other" column holds the whole DistributorOtherInfo as a dbObject.
''' </summary>
Public Class Distributors
    Inherits persistentList

    Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of DAL.sqlColumnProperties)

        Dim ret As List(Of DAL.sqlColumnProperties) = New List(Of DAL.sqlColumnProperties)
        ' idDistributor is the only column passed True as the third argument.
        ret.Add(New DAL.sqlColumnProperties("idDistributor", dbTypes.dbInteger, True))
        ret.Add(New DAL.sqlColumnProperties("name", dbTypes.dbString, False))
        ret.Add(New DAL.sqlColumnProperties("CIF", dbTypes.dbString, False))
        ret.Add(New DAL.sqlColumnProperties("mail", dbTypes.dbString, False))
        ret.Add(New DAL.sqlColumnProperties("contactMails", dbTypes.dbString, False))
        ret.Add(New DAL.sqlColumnProperties("parentDistributor", dbTypes.dbInteger, False))
        ret.Add(New DAL.sqlColumnProperties("passwordHash", dbTypes.dbString, False))
        ret.Add(New DAL.sqlColumnProperties("passwordSalt", dbTypes.dbString, False))
        ret.Add(New DAL.sqlColumnProperties("logoBase64", dbTypes.dbString, False))
        ret.Add(New DAL.sqlColumnProperties("enabled", dbTypes.dbBoolean, False))
        ret.Add(New DAL.sqlColumnProperties("other", dbTypes.dbObject, False))

        Return ret
    End Function
    Public Overrides Function getObjectType() As System.Type
        Return GetType(Distributor)
    End Function
    Sub New(pDatabaseName As String)
        MyBase.databaseName = pDatabaseName
    End Sub
    ''' <summary>
    ''' databaseName keeps the default set by persistentList. The lazy properties of Distributor
    ''' always go through this constructor.
    ''' </summary>
    Sub New()
    End Sub

End Class
