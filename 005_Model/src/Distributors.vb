Imports DAL

''' <summary>
''' Column definitions for Distributor rows. Column names equal the Distributor property names
''' that are stored. The "other" column holds the whole DistributorOtherInfo as a serialized column.
''' </summary>
Public Class Distributors
    Inherits persistentList

    Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of DAL.sqlColumnProperties)

        Dim ret As List(Of DAL.sqlColumnProperties) = New List(Of DAL.sqlColumnProperties)
        ' idDistributor is the only column passed True as the third argument.
        ret.Add(New DAL.sqlColumnProperties("idDistributor", dbTypes.int, True))
        ret.Add(New DAL.sqlColumnProperties("name", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("CIF", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("mail", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("contactMails", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("parentDistributor", dbTypes.int, False))
        ret.Add(New DAL.sqlColumnProperties("passwordHash", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("passwordSalt", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("logoBase64", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("enabled", dbTypes.bool, False))
        ret.Add(New DAL.sqlColumnProperties("other", dbTypes.serialized, False))

        Return ret
    End Function
    Public Overrides Function getObjectType() As System.Type
        Return GetType(Distributor)
    End Function
    Sub New(pDatabaseName As String)
        MyBase.databaseName = pDatabaseName
    End Sub
    ''' <summary>
    ''' databaseName keeps the default set by persistentList.
    ''' </summary>
    Sub New()
    End Sub

End Class
