Imports DAL

''' <summary>
''' Column definitions for Company rows. Column names equal the Company property names that are
''' stored. The "options" column holds the whole CompanyOptions serialized.
''' </summary>
Public Class Companies
    Inherits persistentList

    Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of DAL.sqlColumnProperties)
        Dim ret As List(Of DAL.sqlColumnProperties) = New List(Of DAL.sqlColumnProperties)
        ret.Add(New DAL.sqlColumnProperties("idCompany", dbTypes.int, True))
        ret.Add(New DAL.sqlColumnProperties("name", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("mail", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("contactMails", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("idDistributor", dbTypes.int, False))
        ret.Add(New DAL.sqlColumnProperties("passwordHash", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("passwordSalt", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("CIF", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("options", dbTypes.serialized, False))
        Return ret
    End Function

    Public Overrides Function getObjectType() As System.Type
        Return GetType(Company)
    End Function

    Sub New(pDatabaseName As String)
        MyBase.databaseName = pDatabaseName
    End Sub

    Sub New()
    End Sub

End Class
