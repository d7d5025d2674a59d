' Distributor storage runs through one Model.Distributors list, filtered by the idDistributor,
' parentDistributor or mail columns, with each write followed by a synchronize call. Each
' distributor read back passes through fromThisDatabase, which stamps it with this list's database
' name so that its lazy Companies, parent and children properties query that same database.
' Inserts from field values refuse a mail already in use and store a salted sha256 hash instead of
' the password.
Imports DAL
Imports settingsCS

Public Class DistributorsBrain
    Public Property oDistributors As Model.Distributors

    Sub New()
        Me.oDistributors = New Model.Distributors
    End Sub

    Sub New(databaseName As String)
        Me.oDistributors = New Model.Distributors(databaseName)
    End Sub

    ''' <summary>Marks a distributor as read from this brain's database, where its lazy properties read too.</summary>
    Private Function fromThisDatabase(distributor As Distributor) As Distributor
        ' Used as the ConvertAll converter in every read method; without it a distributor read
        ' from a named database would send its lazy queries to the default one.
        distributor.databaseName = Me.oDistributors.databaseName
        Return distributor
    End Function

    Sub addDistributor(name As String, mail As String, contactMails As String, CIF As String, parentDistributor As Integer, password As String, logoBase64 As String, other As DistributorOtherInfo)
        ' The mail must be unused: an existing distributor with the same mail aborts the insert
        ' with an exception before anything is written.
        If Me.getDistributorbyMail(mail) Is Nothing Then
            ' A Nothing other is replaced by an empty DistributorOtherInfo so the serialized other
            ' column gets a value. New distributors always start enabled.
            If other Is Nothing Then other = New DistributorOtherInfo
            Dim salt As String = Guid.NewGuid.ToString
            Dim pwdhash As String = sha256.GetShaHash(password, salt)
            Me.oDistributors.add(New Distributor With {.name = name, .CIF = CIF, .mail = mail, .contactMails = contactMails, .parentDistributor = parentDistributor, .passwordHash = pwdhash, .passwordSalt = salt, .enabled = True, .other = other, .logoBase64 = logoBase64})
            Me.oDistributors.synchronize(True)
        Else
            Throw New Exception("Distributor with email """ & mail & """ already exists.")
        End If
    End Sub
    ''' <summary>
    ''' This overload skips the mail check and the hashing, storing the object exactly as given.
    ''' </summary>
    Sub addDistributor(Distributor As Distributor)
        Me.oDistributors.add(Distributor)
        Me.oDistributors.synchronize(True)
    End Sub

    Sub updateDistributor(idDistributor As Integer, newDistributor As Distributor, Optional newPassword As String = "")
        ' As in the company update, an empty newPassword writes back the hash and salt
        ' newDistributor already holds, so these must be the stored ones.
        If newPassword <> "" Then
            newDistributor.passwordSalt = Guid.NewGuid.ToString
            newDistributor.passwordHash = sha256.GetShaHash(newPassword, newDistributor.passwordSalt)
        End If
        If idDistributor <> newDistributor.idDistributor Then
            Throw New Exception("No se puede modificar el parámetro identificador.")
        Else
            ' Every stored column except idDistributor is written, enabled and parentDistributor
            ' included, so disabling a distributor or moving it under another parent goes through
            ' this call.
            Me.oDistributors.update({"name", "CIF", "mail", "contactMails", "parentDistributor", "passwordHash", "passwordSalt", "logoBase64", "enabled", "other"}, {newDistributor.name, newDistributor.CIF, newDistributor.mail, newDistributor.contactMails, newDistributor.parentDistributor, newDistributor.passwordHash, newDistributor.passwordSalt, newDistributor.logoBase64, newDistributor.enabled, newDistributor.other}, {New selectCondition("idDistributor", selectCondition.operatorEnum.equals, idDistributor)})
            Me.oDistributors.synchronize()
        End If
    End Sub

    Function getAllDistributor(Optional order As DAL.sortResultsCondition.orderWay = 1, Optional offset As Integer = 0, Optional numresults As Integer = 999999999, Optional orderByField As String = "idDistributor") As List(Of Distributor)
        Dim ret As List(Of Distributor) = Me.oDistributors.list(New DAL.sortResultsCondition(numresults, orderByField, order, offset)).ConvertAll(Of Distributor)(AddressOf fromThisDatabase)
        Return ret
    End Function

    Function getDistributor(idDistributor As Integer) As Distributor
        Dim ret As List(Of Distributor) = Me.oDistributors.list({New selectCondition("idDistributor", selectCondition.operatorEnum.equals, idDistributor)}).ConvertAll(Of Distributor)(AddressOf fromThisDatabase)
        If ret.Count > 0 Then
            Return ret(0)
        Else
            Return Nothing
        End If
    End Function

    Function getChildDistributors(parentDistributor As Integer) As List(Of Distributor)
        ' Gives Nothing rather than an empty list when no distributor has this parent, which is
        ' why Distributor.childDistributors and companyBelongsToDistributor check for Nothing.
        Dim ret As List(Of Distributor) = Me.oDistributors.list({New selectCondition("parentDistributor", selectCondition.operatorEnum.equals, parentDistributor)}).ConvertAll(Of Distributor)(AddressOf fromThisDatabase)
        If ret.Count > 0 Then
            Return ret
        Else
            Return Nothing
        End If
    End Function

    Function getDistributorbyMail(mail As String) As Distributor
        Dim ret As List(Of Distributor) = Me.oDistributors.list({New selectCondition("mail", selectCondition.operatorEnum.equals, mail)}).ConvertAll(Of Distributor)(AddressOf fromThisDatabase)
        If ret.Count > 0 Then
            Return ret(0)
        Else
            Return Nothing
        End If
    End Function

    Function searchDistributor(Optional order As DAL.sortResultsCondition.orderWay = 1, Optional offset As Integer = 0, Optional numresults As Integer = 999999999, Optional conditions As selectCondition() = Nothing, Optional orderByField As String = "idDistributor") As List(Of Distributor)
        Dim ret As List(Of Distributor) = Me.oDistributors.list(New DAL.sortResultsCondition(numresults, orderByField, order, offset), If(conditions, New selectCondition() {})).ConvertAll(Of Distributor)(AddressOf fromThisDatabase)
        Return ret
    End Function

    Sub removeDistributor(idDistributor As Integer)
        ' Only the distributor's own row is deleted here; its companies and child distributors are
        ' left in place and need separate calls such as removeCompanysForDistributor.
        Me.oDistributors.remove({New selectCondition("idDistributor", selectCondition.operatorEnum.equals, idDistributor)})
        Me.oDistributors.synchronize()
    End Sub

End Class
