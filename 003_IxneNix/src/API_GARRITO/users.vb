Imports System.Web.Script.Serialization

Namespace API_GARRITO
Public Class users

    ''' <summary>
    ''' Gets a user metadata by name
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="locale">Client language</param>
    ''' <param name="largeRequest">Indicates if the request is big.</param>
    Public Function getUserByToken(ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As userResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/token/" & token & "/?deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getUserByTokenDidFinish(Nothing)
            Return New userResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(userResponse), dict)
        RaiseEvent getUserByTokenDidFinish(ret)
        Return ret
    End Function
    Public Event getUserByTokenDidFinish(ByVal value As userResponse)
    Public Sub getUserByToken_async(ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUserByToken(token, deviceId, locale, largeRequest), Sub() RaiseEvent getUserByTokenDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Gets a user metadata by id
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="locale">Client language</param>
    ''' <param name="largeRequest">Indicates if the request is big.</param>
    Public Function getUserById(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As userResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/id/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getUserByIdDidFinish(Nothing)
            Return New userResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(userResponse), dict)
        RaiseEvent getUserByIdDidFinish(ret)
        Return ret
    End Function
    Public Event getUserByIdDidFinish(ByVal value As userResponse)
    Public Sub getUserById_async(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUserById(userId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getUserByIdDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Gets a list of all functional users of a company
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="locale">Client language</param>
    Public Function getUsersFromCompany(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/all/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&getImages=" & Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getUsersFromCompanyDidFinish(Nothing)
            Return New userListResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(userListResponse), dict)
        RaiseEvent getUsersFromCompanyDidFinish(ret)
        Return ret
    End Function
    Public Event getUsersFromCompanyDidFinish(ByVal value As userListResponse)
    Public Sub getUsersFromCompany_async(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUsersFromCompany(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getUsersFromCompanyDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Gets a list of all mailboxes of a company
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="locale">Client language</param>
    Public Function getMailboxesFromCompany(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/allmailboxes/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&getImages=" & Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getMailboxesFromCompanyDidFinish(Nothing)
            Return New userListResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(userListResponse), dict)
        RaiseEvent getMailboxesFromCompanyDidFinish(ret)
        Return ret
    End Function
    Public Event getMailboxesFromCompanyDidFinish(ByVal value As userListResponse)
    Public Sub getMailboxesFromCompany_async(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getMailboxesFromCompany(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getMailboxesFromCompanyDidFinish(Nothing)))
        t.Start()
    End Sub

    ''' <summary>
    ''' Gets a list of all functional users of a company that shares its users list with the administrator user
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="locale">Client language</param>
    Public Function getUsersFromCompanyRequestedByAdministrator(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/allRequestedByAdmin/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&getImages=" & Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getUsersFromCompanyRequestedByAdministratorDidFinish(Nothing)
            Return New userListResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(userListResponse), dict)
        RaiseEvent getUsersFromCompanyRequestedByAdministratorDidFinish(ret)
        Return ret
    End Function
    Public Event getUsersFromCompanyRequestedByAdministratorDidFinish(ByVal value As userListResponse)
    Public Sub getUsersFromCompanyRequestedByAdministrator_async(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUsersFromCompanyRequestedByAdministrator(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getUsersFromCompanyRequestedByAdministratorDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Gets a list of all mailboxes of a company that shares its mailboxes list with the administrator user
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="locale">Client language</param>
    Public Function getMailboxesFromCompanyRequestedByAdministrator(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/allmailboxesRequestedByAdmin/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&getImages=" & Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getMailboxesFromCompanyRequestedByAdministratorDidFinish(Nothing)
            Return New userListResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(userListResponse), dict)
        RaiseEvent getMailboxesFromCompanyRequestedByAdministratorDidFinish(ret)
        Return ret
    End Function
    Public Event getMailboxesFromCompanyRequestedByAdministratorDidFinish(ByVal value As userListResponse)
    Public Sub getMailboxesFromCompanyRequestedByAdministrator_async(ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal getImages As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getMailboxesFromCompanyRequestedByAdministrator(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getMailboxesFromCompanyRequestedByAdministratorDidFinish(Nothing)))
        t.Start()
    End Sub

    ''' <summary>
    ''' Updates a user in a company
    ''' </summary>
    ''' <param name="userId">User id</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="name">User full name</param>
    ''' <param name="phone">User phone number</param>
    ''' <param name="nickname">User nickname</param>
    ''' <param name="canReadOthersDocuments">value indicating if this user can search documents of other users</param>
    ''' <param name="canDelete">value indicating if this user can delete documents</param>
    ''' <param name="canUpload">value indicating if this user can upload documents</param>
    ''' <param name="canModify">value indicating if this user can modify documents metadata</param>
    ''' <param name="canAdministrate">value indicating if this user can modify distribution lists</param>
    ''' <param name="locale">Client language</param>
    ''' <param name="postStream">Post metadata</param>
    Public Function updateUser(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal name As String, ByVal phone As String, ByVal nickname As String, ByVal canReadOthersDocuments As String, ByVal canDelete As String, ByVal canUpload As String, ByVal canModify As String, ByVal canAdministrate As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/id/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&phone=" & Uri.EscapeDataString(If(phone, "")) & "&nickname=" & Uri.EscapeDataString(If(nickname, "")) & "&canReadOthersDocuments=" & Uri.EscapeDataString(If(canReadOthersDocuments, "")) & "&canDelete=" & Uri.EscapeDataString(If(canDelete, "")) & "&canUpload=" & Uri.EscapeDataString(If(canUpload, "")) & "&canModify=" & Uri.EscapeDataString(If(canModify, "")) & "&canAdministrate=" & Uri.EscapeDataString(If(canAdministrate, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "POST", postStream, Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent updateUserDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent updateUserDidFinish(ret)
        Return ret
    End Function
    Public Event updateUserDidFinish(ByVal value As basicResponse)
    Public Sub updateUser_async(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal name As String, ByVal phone As String, ByVal nickname As String, ByVal canReadOthersDocuments As String, ByVal canDelete As String, ByVal canUpload As String, ByVal canModify As String, ByVal canAdministrate As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() updateUser(userId, token, deviceId, companyId, name, phone, nickname, canReadOthersDocuments, canDelete, canUpload, canModify, canAdministrate, locale, postStream, largeRequest), Sub() RaiseEvent updateUserDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Saves the client visualization options from an user
    ''' </summary>
    ''' <param name="userId">User id</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="version">Client version number (3 digits separated by points. Example: 3.6.5)</param>
    ''' <param name="locale">Client language</param>
    ''' <param name="visualizationOptions">Client visualization options</param>
    ''' <param name="postStream">Post metadata</param>
    Public Function updateUserOptions(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal version As String, ByVal locale As String, ByVal visualizationOptions As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/id/options/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&version=" & Uri.EscapeDataString(If(version, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&visualizationOptions=" & Uri.EscapeDataString(If(visualizationOptions, "")), "POST", postStream, Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent updateUserOptionsDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent updateUserOptionsDidFinish(ret)
        Return ret
    End Function
    Public Event updateUserOptionsDidFinish(ByVal value As basicResponse)
    Public Sub updateUserOptions_async(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal version As String, ByVal locale As String, ByVal visualizationOptions As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() updateUserOptions(userId, token, deviceId, version, locale, visualizationOptions, postStream, largeRequest), Sub() RaiseEvent updateUserOptionsDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Removes an user from a company
    ''' </summary>
    ''' <param name="companyId">Company id</param>
    ''' <param name="userId">User id</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="destinationUserId">User id to which documents of the user will be moved before removing it from the company. Use an empty string to delete the user without moving documents.</param>
    ''' <param name="locale">Client language</param>
    Public Function removeUserFromCompany(ByVal companyId As String, ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal destinationUserId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&destinationUserId=" & Uri.EscapeDataString(If(destinationUserId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent removeUserFromCompanyDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent removeUserFromCompanyDidFinish(ret)
        Return ret
    End Function
    Public Event removeUserFromCompanyDidFinish(ByVal value As basicResponse)
    Public Sub removeUserFromCompany_async(ByVal companyId As String, ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal destinationUserId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeUserFromCompany(companyId, userId, token, deviceId, destinationUserId, locale, largeRequest), Sub() RaiseEvent removeUserFromCompanyDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Gets a list of contacts from an user
    ''' </summary>
    ''' <param name="userId">User id</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="locale">Client language</param>
    Public Function getContacts(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As contactListResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/contacts/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getContactsDidFinish(Nothing)
            Return New contactListResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(contactListResponse), dict)
        RaiseEvent getContactsDidFinish(ret)
        Return ret
    End Function
    Public Event getContactsDidFinish(ByVal value As contactListResponse)
    Public Sub getContacts_async(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getContacts(userId, token, deviceId, companyId, locale, largeRequest), Sub() RaiseEvent getContactsDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Adds a new contact to an user.
    ''' </summary>
    ''' <param name="userId">User id</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="name">Contact name</param>
    ''' <param name="mail">Contact mail</param>
    ''' <param name="locale">Client language</param>
    Public Function addContactToUser(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal name As String, ByVal mail As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/contacts/new/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&mail=" & Uri.EscapeDataString(If(mail, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent addContactToUserDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent addContactToUserDidFinish(ret)
        Return ret
    End Function
    Public Event addContactToUserDidFinish(ByVal value As basicResponse)
    Public Sub addContactToUser_async(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal name As String, ByVal mail As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addContactToUser(userId, token, deviceId, companyId, name, mail, locale, largeRequest), Sub() RaiseEvent addContactToUserDidFinish(Nothing)))
        t.Start()
    End Sub

    ''' <summary>
    ''' Removes a contact from an user.
    ''' </summary>
    ''' <param name="userId">User id</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="mail">Contact mail</param>
    ''' <param name="locale">Client language</param>
    Public Function removeContactFromUser(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal mail As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/contacts/remove/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&mail=" & Uri.EscapeDataString(If(mail, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent removeContactFromUserDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent removeContactFromUserDidFinish(ret)
        Return ret
    End Function
    Public Event removeContactFromUserDidFinish(ByVal value As basicResponse)
    Public Sub removeContactFromUser_async(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal mail As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeContactFromUser(userId, token, deviceId, companyId, mail, locale, largeRequest), Sub() RaiseEvent removeContactFromUserDidFinish(Nothing)))
        t.Start()
    End Sub

    ''' <summary>
    ''' Updates information about an existing contact for a user
    ''' </summary>
    ''' <param name="userId">User id</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="oldmail">Previous value mail of contact</param>
    ''' <param name="name">New value of name of contact</param>
    ''' <param name="mail">New value of mail of contact</param>
    ''' <param name="locale">Client language</param>
    Public Function updateContactFromUser(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal oldmail As String, ByVal name As String, ByVal mail As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/contacts/update/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&oldmail=" & Uri.EscapeDataString(If(oldmail, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&mail=" & Uri.EscapeDataString(If(mail, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent updateContactFromUserDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent updateContactFromUserDidFinish(ret)
        Return ret
    End Function
    Public Event updateContactFromUserDidFinish(ByVal value As basicResponse)
    Public Sub updateContactFromUser_async(ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal oldmail As String, ByVal name As String, ByVal mail As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() updateContactFromUser(userId, token, deviceId, companyId, oldmail, name, mail, locale, largeRequest), Sub() RaiseEvent updateContactFromUserDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Gets a list of companies (minimal info) to which a logged user belongs
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="locale">Client language</param>
    Public Function getCompaniesToWhichUserBelongs(ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As companyListResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/userCompanies/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getCompaniesToWhichUserBelongsDidFinish(Nothing)
            Return New companyListResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(companyListResponse), dict)
        RaiseEvent getCompaniesToWhichUserBelongsDidFinish(ret)
        Return ret
    End Function
    Public Event getCompaniesToWhichUserBelongsDidFinish(ByVal value As companyListResponse)
    Public Sub getCompaniesToWhichUserBelongs_async(ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getCompaniesToWhichUserBelongs(token, deviceId, locale, largeRequest), Sub() RaiseEvent getCompaniesToWhichUserBelongsDidFinish(Nothing)))
        t.Start()
    End Sub

    ''' <summary>
    ''' Gets the information of a company
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="locale">Client language</param>
    ''' <param name="companyId">Company id</param>
    Public Function getCompanyInfo(ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As companyResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/companyInfo/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")), "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent getCompanyInfoDidFinish(Nothing)
            Return New companyResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(companyResponse), dict)
        RaiseEvent getCompanyInfoDidFinish(ret)
        Return ret
    End Function
    Public Event getCompanyInfoDidFinish(ByVal value As companyResponse)
    Public Sub getCompanyInfo_async(ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getCompanyInfo(token, deviceId, locale, companyId, largeRequest), Sub() RaiseEvent getCompanyInfoDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Updates the information of a company
    ''' </summary>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="locale">Client language</param>
    ''' <param name="companyId">Company id</param>
    ''' <param name="smtpServer">Location of smtp server for company</param>
    ''' <param name="smtpUser">User of smtp server used to send email for company</param>
    ''' <param name="smtpPassword">Password of smtp server used to send email for company</param>
    ''' <param name="smtpIsSSL">Value indicating whether the smtp server used is SSL</param>
    ''' <param name="visualizationOptions">String containing metadata information (in JSON format) for the design of company</param>
    Public Function setCompanyInfo(ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, ByVal smtpServer As String, ByVal smtpUser As String, ByVal smtpPassword As String, ByVal smtpIsSSL As String, ByVal visualizationOptions As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/setCompanyInfo/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&smtpServer=" & Uri.EscapeDataString(If(smtpServer, "")) & "&smtpUser=" & Uri.EscapeDataString(If(smtpUser, "")) & "&smtpPassword=" & Uri.EscapeDataString(If(smtpPassword, "")) & "&smtpIsSSL=" & Uri.EscapeDataString(If(smtpIsSSL, "")) & "&visualizationOptions=" & Uri.EscapeDataString(If(visualizationOptions, "")), "POST", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent setCompanyInfoDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent setCompanyInfoDidFinish(ret)
        Return ret
    End Function
    Public Event setCompanyInfoDidFinish(ByVal value As basicResponse)
    Public Sub setCompanyInfo_async(ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, ByVal smtpServer As String, ByVal smtpUser As String, ByVal smtpPassword As String, ByVal smtpIsSSL As String, ByVal visualizationOptions As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() setCompanyInfo(token, deviceId, locale, companyId, smtpServer, smtpUser, smtpPassword, smtpIsSSL, visualizationOptions, largeRequest), Sub() RaiseEvent setCompanyInfoDidFinish(Nothing)))
        t.Start()
    End Sub

    ''' <summary>
    ''' Send a notification email to the specified user
    ''' </summary>
    ''' <param name="recipientMail">Email address of the user to which the mail will be sent</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id to which belong the user</param>
    ''' <param name="locale">Client language</param>
    ''' <param name="isMailbox">value indicating whether the user is actually a mailbox</param>
    Public Function sendUserSignInMail(ByVal recipientMail As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal isMailbox As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/users/signInMail/" & recipientMail & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&isMailbox=" & Uri.EscapeDataString(If(isMailbox, "")), "POST", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent sendUserSignInMailDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent sendUserSignInMailDidFinish(ret)
        Return ret
    End Function
    Public Event sendUserSignInMailDidFinish(ByVal value As basicResponse)
    Public Sub sendUserSignInMail_async(ByVal recipientMail As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, ByVal isMailbox As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() sendUserSignInMail(recipientMail, token, deviceId, companyId, locale, isMailbox, largeRequest), Sub() RaiseEvent sendUserSignInMailDidFinish(Nothing)))
        t.Start()
    End Sub


    ''' <summary>
    ''' Send a testing email to the specified user
    ''' </summary>
    ''' <param name="recipientMail">Email address of the user to which the mail will be sent</param>
    ''' <param name="token">Logged user token</param>
    ''' <param name="deviceId">Device id obtained from the server</param>
    ''' <param name="companyId">Company id to which belong the user</param>
    ''' <param name="locale">Client language</param>
    Public Function sendTestMail(ByVal recipientMail As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        Dim result As String = http.callRESTfunction(http.baseURL & "users/users/testMail/" & recipientMail & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent sendTestMailDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim jss As JavaScriptSerializer = New JavaScriptSerializer
        jss.MaxJsonLength = 2147483644
        Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(result)
        Dim ret As Object = http.deserializeDictionary(GetType(basicResponse), dict)
        RaiseEvent sendTestMailDidFinish(ret)
        Return ret
    End Function
    Public Event sendTestMailDidFinish(ByVal value As basicResponse)
    Public Sub sendTestMail_async(ByVal recipientMail As String, ByVal token As String, ByVal deviceId As String, ByVal companyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim t As Threading.Thread = New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() sendTestMail(recipientMail, token, deviceId, companyId, locale, largeRequest), Sub() RaiseEvent sendTestMailDidFinish(Nothing)))
        t.Start()
    End Sub

End Class
End Namespace
