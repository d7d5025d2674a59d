' Maps UsuarioDSLopd objects to two varchar columns, UserCod and UserPwd, and binds the list to
' the DSLopd database in its only constructor, so no other database can be chosen.
Imports DAL

Public Class usuarios
    Inherits persistentList

    Public Overrides Function databaseTypesOfObjectProperties() As System.Collections.Generic.List(Of DAL.sqlColumnProperties)

        Dim ret As List(Of DAL.sqlColumnProperties) = New List(Of DAL.sqlColumnProperties)
        ret.Add(New DAL.sqlColumnProperties("UserCod", dbTypes.varchar, False))
        ret.Add(New DAL.sqlColumnProperties("UserPwd", dbTypes.varchar, False))


        Return ret
    End Function
    Public Overrides Function getObjectType() As System.Type
        Return GetType(UsuarioDSLopd)
    End Function
    Sub New()
        MyBase.databaseName = "DSLopd"
    End Sub

End Class
