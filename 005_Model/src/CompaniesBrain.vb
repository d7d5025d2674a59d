' Company storage runs through one Model.Companies list, which each method queries or changes by
' building selectCondition filters on the idCompany, mail or idDistributor columns. Each write is
' followed at once by a synchronize call on the same list. Reads turn the returned rows into
' Company objects, and single-row lookups give Nothing when nothing matches. In addCompany and in
' updateCompany with a non-empty newPassword, the password is replaced by a fresh GUID salt and
' the sha256 hash of password and salt.
Imports DAL
Imports settingsCS

Public Class CompaniesBrain
    Public Property oCompanies As Model.Companies

    Sub New()
        Me.oCompanies = New Model.Companies
    End Sub

    Sub New(databaseName As String)
        Me.oCompanies = New Model.Companies(databaseName)
    End Sub

    Sub addCompany(name As String, mail As String, contactMails As String, CIF As String, idDistributor As Integer, password As String, Optional options As CompanyOptions = Nothing)
        ' Each company gets its own random salt, so two companies with the same password still
        ' store different hashes; the salt is stored beside the hash so the hash can be
        ' recomputed.
        Dim salt As String = Guid.NewGuid.ToString
        Dim pwdhash As String = sha256.GetShaHash(password, salt)
        Me.oCompanies.add(New Company With {.name = name, .mail = mail, .contactMails = contactMails, .idDistributor = idDistributor, .passwordHash = pwdhash, .passwordSalt = salt, .CIF = CIF, .options = options})
        Me.oCompanies.synchronize(True)
    End Sub
    ''' <summary>
    ''' Stores the object as given, with no hashing, so passwordHash and passwordSalt must already
    ''' be filled by the caller.
    ''' </summary>
    Sub addCompany(Company As Company)
        Me.oCompanies.add(Company)
        Me.oCompanies.synchronize(True)
    End Sub

    Sub updateCompany(idCompany As Integer, newCompany As Company, Optional newPassword As String = "")
        ' An empty newPassword keeps the hash and salt newCompany already carries, and those are
        ' still written below, so the caller must pass the stored values to keep the old password.
        ' The hash is set before the id check, so newCompany is changed even when the call then
        ' throws.
        If newPassword <> "" Then
            newCompany.passwordSalt = Guid.NewGuid.ToString
            newCompany.passwordHash = sha256.GetShaHash(newPassword, newCompany.passwordSalt)
        End If
        If idCompany <> newCompany.idCompany Then
            Throw New Exception("No se puede modificar el parámetro identificador.")
        Else
            ' Only these eight columns are written, on the row whose idCompany matches; idCompany
            ' itself is never changed.
            Me.oCompanies.update({"name", "mail", "contactMails", "idDistributor", "passwordHash", "passwordSalt", "CIF", "options"}, {newCompany.name, newCompany.mail, newCompany.contactMails, newCompany.idDistributor, newCompany.passwordHash, newCompany.passwordSalt, newCompany.CIF, newCompany.options}, {New selectCondition("idCompany", selectCondition.operatorEnum.equals, idCompany)})
            Me.oCompanies.synchronize()
        End If
    End Sub

    ''' <summary>
    ''' numresults defaults to 999999999, so in practice every row is returned, starting at offset
    ''' and sorted by orderByField.
    ''' </summary>
    Function getAllCompany(Optional order As DAL.sortResultsCondition.orderWay = 1, Optional offset As Integer = 0, Optional numresults As Integer = 999999999, Optional orderByField As String = "idCompany") As List(Of Company)
        Dim ret As List(Of Company) = Me.oCompanies.list(New DAL.sortResultsCondition(numresults, orderByField, order, offset)).ConvertAll(Of Company)(Function(x As Company) x)
        Return ret
    End Function

    Function getCompany(idCompany As Integer) As Company
        Dim ret As List(Of Company) = Me.oCompanies.list({New selectCondition("idCompany", selectCondition.operatorEnum.equals, idCompany)}).ConvertAll(Of Company)(Function(x As Company) x)
        If ret.Count > 0 Then
            Return ret(0)
        Else
            Return Nothing
        End If
    End Function

    Function getCompanyByMail(mail As String) As Company
        ' When several companies share the mail, only the first row returned is given back.
        Dim ret As List(Of Company) = Me.oCompanies.list({New selectCondition("mail", selectCondition.operatorEnum.equals, mail)}).ConvertAll(Of Company)(Function(x As Company) x)
        If ret.Count > 0 Then
            Return ret(0)
        Else
            Return Nothing
        End If
    End Function

    Function searchCompany(Optional order As DAL.sortResultsCondition.orderWay = 1, Optional offset As Integer = 0, Optional numresults As Integer = 999999999, Optional conditions As selectCondition() = Nothing, Optional orderByField As String = "idCompany") As List(Of Company)
        ' A Nothing conditions array becomes an empty one, so the search is then a plain sorted
        ' listing like getAllCompany.
        Dim ret As List(Of Company) = Me.oCompanies.list(New DAL.sortResultsCondition(numresults, orderByField, order, offset), If(conditions, New selectCondition() {})).ConvertAll(Of Company)(Function(x As Company) x)
        Return ret
    End Function

    Sub removeCompany(idCompany As Integer)
        Me.oCompanies.remove({New selectCondition("idCompany", selectCondition.operatorEnum.equals, idCompany)})
        Me.oCompanies.synchronize()
    End Sub

    Sub removeCompanysForDistributor(idDistributor As Integer)
        Me.oCompanies.remove({New selectCondition("idDistributor", selectCondition.operatorEnum.equals, idDistributor)})
        Me.oCompanies.synchronize()
    End Sub

    Function getCompanysForDistributor(idDistributor As Integer) As List(Of Company)
        Dim ret As List(Of Company) = Me.oCompanies.list({New selectCondition("idDistributor", selectCondition.operatorEnum.equals, idDistributor)}).ConvertAll(Of Company)(Function(x As Company) x)
        Return ret
    End Function

End Class
