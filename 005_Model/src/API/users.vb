Imports System.Threading

Namespace API
''' <summary>
''' Every call comes as a pair. The function blocks, returns the parsed response and raises its
''' DidFinish event. The _async sub runs that same function on a new thread, and there the event is
''' the only way to get the result.
''' </summary>
Public Class users
    ''' <summary>
    ''' Handlers receive the parsed userResponse, or Nothing when the body was empty or when the
    ''' fallback lambda in getUserByToken_async raises it. The blocking function raises it as well,
    ''' so a handler attached for the _async form also runs on direct calls.
    ''' </summary>
    Public Event getUserByTokenDidFinish(value As userResponse)
    ''' <summary>
    ''' Attach handlers before calling. The blank argument leaves that callRESTfunction parameter at
    ''' its default, and largeRequest is passed through untouched.
    ''' </summary>
    Public Function getUserByToken(token As String, deviceId As String, locale As String, Optional ByVal largeRequest As Boolean = False) As userResponse
        ' token is a path segment here, while every other call sends it as a query value. All
        ' values are concatenated unchanged, so one holding '/', '?', '&' or '#' changes what the
        ' URL means.
        Dim responseBody As String = callRESTfunction(baseURL + "users/token/" + token + "/?deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, , largeRequest)

        ' VB string equality treats Nothing as equal to "", so a null body also lands here. The
        ' event then gets Nothing while the caller gets a fresh empty userResponse, so handlers
        ' must check for Nothing but users of the return value need not.
        If responseBody = "" Then
            RaiseEvent getUserByTokenDidFinish(Nothing)
            ' The new object carries only userResponse's default values, so to the caller of the
            ' blocking form an empty body cannot be told apart from a response whose fields were
            ' all empty.
            Return New userResponse()
        Else
            ' A serializer is built per call, so the threads started by the _async subs never
            ' share one instance.
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            ' Raises the serializer's length limit far above its default so long responses are not
            ' rejected with an exception while parsing.
            jss.MaxJsonLength = int32.MaxValue - 3

            ' DeserializeObject yields a Dictionary only for a top-level JSON object. A top-level
            ' array or scalar makes this implicit conversion throw InvalidCastException, and
            ' malformed JSON throws ArgumentException. Either way the event is never raised.
            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            ' _response is typed Object, so the event argument and the typed return below convert
            ' it implicitly. A non-Nothing result of any other type throws InvalidCastException at
            ' that point, after parsing has already succeeded and before any handler runs.
            Dim _response As Object = deserializeDictionary(GetType(userResponse), dict)

            ' The event fires before the return, so in the blocking form every handler finishes,
            ' on the calling thread, before the caller sees the value.
            RaiseEvent getUserByTokenDidFinish(_response)
            ' If deserializeDictionary yields Nothing, the caller gets Nothing here, unlike the
            ' empty-body branch, which always returns a new object.
            Return _response
        End If

    End Function
    ''' <summary>
    ''' The lambda captures the arguments, and they are read on the new thread after this sub has
    ''' returned. The caller gets no value and no reference to the thread, so it cannot join or
    ''' cancel the request and learns the outcome only through getUserByTokenDidFinish.
    ''' </summary>
    Public Sub getUserByToken_async(token As String, deviceId As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        ' Handlers run on this new thread, not the caller's, so UI code must marshal back itself.
        ' An exception from the call is caught by http.runAsyncCall, which raises the event with
        ' Nothing. The thread is a foreground thread, so the process waits for the
        ' request before exiting.
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getUserByToken(token, deviceId, locale, largeRequest), Sub() RaiseEvent getUserByTokenDidFinish(Nothing)))
        ' Each call starts its own thread. Overlapping calls of the same kind can finish in any
        ' order, and the event carries nothing that tells them apart.
        thread.Start()
    End Sub

    ''' <summary>
    ''' Raised by getUserById with the parsed userResponse, by its empty-body branch with Nothing,
    ''' and by the fallback lambda in getUserById_async with Nothing.
    ''' </summary>
    Public Event getUserByIdDidFinish(value As userResponse)
    ''' <summary>
    ''' userId selects the account in the path, while token only authenticates, as a query value.
    ''' </summary>
    Public Function getUserById(userId As String, token As String, deviceId As String, locale As String, Optional ByVal largeRequest As Boolean = False) As userResponse
        ' Example: userId "42", token "a b" and deviceId Nothing give
        ' users/id/42/?token=a%20b&deviceId=&locale=... The If(x, "") guard is needed because
        ' Uri.EscapeDataString throws ArgumentNullException on Nothing. userId is joined
        ' unescaped, and VB string concatenation treats Nothing as empty, so userId Nothing yields
        ' users/id//?token=...
        Dim responseBody As String = callRESTfunction(baseURL + "users/id/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, , largeRequest)

        ' The check runs before any parsing, so an empty or Nothing body never reaches the
        ' serializer.
        If responseBody = "" Then
            ' The event fires before the new object below is built, so handlers never see that
            ' placeholder; only the blocking caller gets it.
            RaiseEvent getUserByIdDidFinish(Nothing)
            Return New userResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            ' The limit is set on each new serializer, so it applies to this call alone and has to
            ' be repeated wherever another serializer is created.
            jss.MaxJsonLength = int32.MaxValue - 3

            ' Any parse exception leaves getUserById before its event is raised. A blocking caller
            ' receives the exception itself, while in the _async form it surfaces inside
            ' http.runAsyncCall on the worker thread.
            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            ' Only the type argument passed to deserializeDictionary differs between the pairs in
            ' this class; the dictionary path is the same for every call.
            Dim _response As Object = deserializeDictionary(GetType(userResponse), dict)

            ' An exception thrown by a handler propagates out of RaiseEvent, so the Return below
            ' is skipped and a blocking caller receives that exception instead of the result.
            ' Handlers later in the invocation list are not run.
            RaiseEvent getUserByIdDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub getUserById_async(userId As String, token As String, deviceId As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getUserById(userId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getUserByIdDidFinish(Nothing)))
        ' Start returns at once. The request, the parsing and the event all happen later on the
        ' new thread, possibly after the caller has issued further calls on this same instance.
        thread.Start()
    End Sub

    ''' <summary>
    ''' Four events in this class carry a userListResponse, so one handler method can be attached to
    ''' all of them, but its argument alone does not show which request finished.
    ''' </summary>
    Public Event getUsersFromCompanyDidFinish(value As userListResponse)
    ''' <summary>
    ''' getImages is a string and is sent exactly as given, so the caller chooses its textual form;
    ''' nothing here converts it.
    ''' </summary>
    Public Function getUsersFromCompany(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        ' Every value here, companyId included, is escaped, so unlike the path-based calls none
        ' can change the URL's shape. For example, companyId "a&b" is sent as a%26b and stays one
        ' value, and getImages Nothing is sent as an empty getImages= rather than left out.
        Dim responseBody As String = callRESTfunction(baseURL + "users/all/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&getImages=" + Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent getUsersFromCompanyDidFinish(Nothing)
            ' A new userListResponse holds only the type's own defaults; nothing here fills in an
            ' empty list.
            Return New userListResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(userListResponse), dict)

            ' Handlers must treat the argument as possibly Nothing even on this branch, because
            ' deserializeDictionary's result is passed through unchecked.
            RaiseEvent getUsersFromCompanyDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' Parameter order, including getImages before largeRequest, is the same as
    ''' getUsersFromCompany, so both forms take identical positional arguments.
    ''' </summary>
    Public Sub getUsersFromCompany_async(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getUsersFromCompany(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getUsersFromCompanyDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' Raised only by getMailboxesFromCompany and its _async form. Handlers on
    ''' getUsersFromCompanyDidFinish are not called for mailbox requests, even though the two events
    ''' have the same signature.
    ''' </summary>
    Public Event getMailboxesFromCompanyDidFinish(value As userListResponse)
    Public Function getMailboxesFromCompany(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        ' Same query parameters and result type as getUsersFromCompany, sent to the allmailboxes
        ' path instead.
        Dim responseBody As String = callRESTfunction(baseURL + "users/allmailboxes/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&getImages=" + Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent getMailboxesFromCompanyDidFinish(Nothing)
            Return New userListResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            ' Mailbox entries are parsed into the same userListResponse type as user entries, so a
            ' consumer cannot tell from the type which list it holds.
            Dim _response As Object = deserializeDictionary(GetType(userListResponse), dict)

            RaiseEvent getMailboxesFromCompanyDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' Each call to this sub starts a separate thread, so a user-list request and a mailbox request
    ''' issued together run in parallel and their events may arrive in either order.
    ''' </summary>
    Public Sub getMailboxesFromCompany_async(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getMailboxesFromCompany(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getMailboxesFromCompanyDidFinish(Nothing)))
        thread.Start()
    End Sub


    ''' <summary>
    ''' A Nothing argument means no list was parsed: the body was empty, deserializeDictionary
    ''' returned Nothing, or the _async fallback fired.
    ''' </summary>
    Public Event getUsersFromCompanyRequestedByAdministratorDidFinish(value As userListResponse)
    ''' <summary>
    ''' Same parameters and result type as getUsersFromCompany, sent to the allRequestedByAdmin
    ''' path.
    ''' </summary>
    Public Function getUsersFromCompanyRequestedByAdministrator(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        ' The path segment is fixed text ending in a slash before the query, so only the escaped
        ' query values vary from one call to the next.
        Dim responseBody As String = callRESTfunction(baseURL + "users/allRequestedByAdmin/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&getImages=" + Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent getUsersFromCompanyRequestedByAdministratorDidFinish(Nothing)
            Return New userListResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            ' The admin-requested user list is parsed into the same userListResponse as the plain
            ' user list, so code that reads one can read the other.
            Dim _response As Object = deserializeDictionary(GetType(userListResponse), dict)

            RaiseEvent getUsersFromCompanyRequestedByAdministratorDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub getUsersFromCompanyRequestedByAdministrator_async(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getUsersFromCompanyRequestedByAdministrator(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getUsersFromCompanyRequestedByAdministratorDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' Raised by the admin-requested mailbox list only. Code that wants both mailbox lists must
    ''' attach to this event and to getMailboxesFromCompanyDidFinish.
    ''' </summary>
    Public Event getMailboxesFromCompanyRequestedByAdministratorDidFinish(value As userListResponse)
    ''' <summary>
    ''' Same parameters and result type as getMailboxesFromCompany, sent to the
    ''' allmailboxesRequestedByAdmin path.
    ''' </summary>
    Public Function getMailboxesFromCompanyRequestedByAdministrator(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False) As userListResponse
        ' Example: companyId "7" and getImages "1" give
        ' users/allmailboxesRequestedByAdmin/?token=...&deviceId=...&companyId=7&locale=...&getImages=1,
        ' with the keys in the same order as the parameters.
        Dim responseBody As String = callRESTfunction(baseURL + "users/allmailboxesRequestedByAdmin/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&getImages=" + Uri.EscapeDataString(If(getImages, "")), "GET", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent getMailboxesFromCompanyRequestedByAdministratorDidFinish(Nothing)
            Return New userListResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(userListResponse), dict)

            RaiseEvent getMailboxesFromCompanyRequestedByAdministratorDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub getMailboxesFromCompanyRequestedByAdministrator_async(token As String, deviceId As String, companyId As String, locale As String, getImages As String, Optional ByVal largeRequest As Boolean = False)
        ' getImages is forwarded as the caller's string, so the _async form sends exactly the same
        ' query as a blocking call with those arguments.
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getMailboxesFromCompanyRequestedByAdministrator(token, deviceId, companyId, locale, getImages, largeRequest), Sub() RaiseEvent getMailboxesFromCompanyRequestedByAdministratorDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' Every POST call in this class returns a basicResponse, while the GET calls return typed
    ''' user, contact or company results.
    ''' </summary>
    Public Event updateUserDidFinish(value As basicResponse)
    ''' <summary>
    ''' The path users/id/ + userId is the same one getUserById reads with GET; only the method and
    ''' the extra query keys differ. postStream is handed on as the body without the If(x, "")
    ''' guard, so Nothing reaches callRESTfunction as Nothing.
    ''' </summary>
    Public Function updateUser(userId As String, token As String, deviceId As String, companyId As String, name As String, phone As String, nickname As String, canReadOthersDocuments As String, canDelete As String, canUpload As String, canModify As String, canAdministrate As String, locale As String, postStream As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' This is the only call that sends a request body: postStream becomes the POST content.
        ' The profile fields and the five permission flags travel in the query string as the
        ' strings given, so an empty string still sends the key with no value.
        Dim responseBody As String = callRESTfunction(baseURL + "users/id/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&name=" + Uri.EscapeDataString(If(name, "")) + "&phone=" + Uri.EscapeDataString(If(phone, "")) + "&nickname=" + Uri.EscapeDataString(If(nickname, "")) + "&canReadOthersDocuments=" + Uri.EscapeDataString(If(canReadOthersDocuments, "")) + "&canDelete=" + Uri.EscapeDataString(If(canDelete, "")) + "&canUpload=" + Uri.EscapeDataString(If(canUpload, "")) + "&canModify=" + Uri.EscapeDataString(If(canModify, "")) + "&canAdministrate=" + Uri.EscapeDataString(If(canAdministrate, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "POST", postStream, Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent updateUserDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            ' Handlers receive the server's basicResponse; nothing here reloads the user or
            ' updates an earlier userResponse.
            RaiseEvent updateUserDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' The 15 parameters are forwarded in the same order as updateUser. A mistake in argument
    ''' order, such as swapping canUpload and canModify, sends a flag under the wrong key with no
    ''' error from this class.
    ''' </summary>
    Public Sub updateUser_async(userId As String, token As String, deviceId As String, companyId As String, name As String, phone As String, nickname As String, canReadOthersDocuments As String, canDelete As String, canUpload As String, canModify As String, canAdministrate As String, locale As String, postStream As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() updateUser(userId, token, deviceId, companyId, name, phone, nickname, canReadOthersDocuments, canDelete, canUpload, canModify, canAdministrate, locale, postStream, largeRequest), Sub() RaiseEvent updateUserDidFinish(Nothing)))
        thread.Start()
    End Sub


    ''' <summary>
    ''' Raised with the parsed basicResponse from updateUserOptions, or with Nothing on an empty
    ''' body or from the _async fallback.
    ''' </summary>
    Public Event updateUserOptionsDidFinish(value As basicResponse)
    ''' <summary>
    ''' Example: userId "42" and version "2.1" give
    ''' users/id/options/42/?token=...&amp;deviceId=...&amp;version=2.1&amp;locale=..., because
    ''' EscapeDataString leaves digits and dots as they are.
    ''' </summary>
    Public Function updateUserOptions(userId As String, token As String, deviceId As String, version As String, locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' POST with an empty body; version travels only in the query string.
        Dim responseBody As String = callRESTfunction(baseURL + "users/id/options/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&version=" + Uri.EscapeDataString(If(version, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent updateUserOptionsDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            ' A POST answer is parsed like any GET answer, so the body must still be a JSON object
            ' for this step to succeed, even when the caller only cares that the update happened.
            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            ' Handlers run on whichever thread called updateUserOptions, which is the new thread
            ' in the _async case.
            RaiseEvent updateUserOptionsDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' version is forwarded as a string, so no format check happens before the request is built on
    ''' the new thread.
    ''' </summary>
    Public Sub updateUserOptions_async(userId As String, token As String, deviceId As String, version As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() updateUserOptions(userId, token, deviceId, version, locale, largeRequest), Sub() RaiseEvent updateUserOptionsDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' A Nothing argument does not say whether the removal took place, only that no response was
    ''' parsed.
    ''' </summary>
    Public Event removeUserFromCompanyDidFinish(value As basicResponse)
    ''' <summary>
    ''' Example: companyId "7" and userId "42" give users/7/42/?token=...; with companyId Nothing
    ''' the concatenation still succeeds and the path becomes users//42/. destinationUserId is a
    ''' query value and is sent even when empty, as destinationUserId=.
    ''' </summary>
    Public Function removeUserFromCompany(companyId As String, userId As String, token As String, deviceId As String, destinationUserId As String, locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' companyId and userId are both path segments here, in that order, so swapping the first
        ' two arguments addresses a different resource without any error from this method.
        Dim responseBody As String = callRESTfunction(baseURL + "users/" + companyId + "/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&destinationUserId=" + Uri.EscapeDataString(If(destinationUserId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent removeUserFromCompanyDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            RaiseEvent removeUserFromCompanyDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' The parameters start with companyId and then userId, while getContacts and the other contact
    ''' calls start with userId; this sub forwards them in the same order it receives them.
    ''' </summary>
    Public Sub removeUserFromCompany_async(companyId As String, userId As String, token As String, deviceId As String, destinationUserId As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() removeUserFromCompany(companyId, userId, token, deviceId, destinationUserId, locale, largeRequest), Sub() RaiseEvent removeUserFromCompanyDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' Raised with the parsed contactListResponse; no other event in this class uses that type.
    ''' </summary>
    Public Event getContactsDidFinish(value As contactListResponse)
    Public Function getContacts(userId As String, token As String, deviceId As String, companyId As String, locale As String, Optional ByVal largeRequest As Boolean = False) As contactListResponse
        ' A GET scoped by both the path userId and the companyId query value; the result is parsed
        ' as a contactListResponse.
        Dim responseBody As String = callRESTfunction(baseURL + "users/contacts/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent getContactsDidFinish(Nothing)
            Return New contactListResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(contactListResponse), dict)

            RaiseEvent getContactsDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' The contact list request runs on its own thread like the others, and its handlers receive a
    ''' contactListResponse, not a userListResponse.
    ''' </summary>
    Public Sub getContacts_async(userId As String, token As String, deviceId As String, companyId As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getContacts(userId, token, deviceId, companyId, locale, largeRequest), Sub() RaiseEvent getContactsDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' The event does not carry the name or mail that was sent, so a caller running several adds at
    ''' once must keep track of them itself.
    ''' </summary>
    Public Event addContactToUserDidFinish(value As basicResponse)
    ''' <summary>
    ''' Example: name "A B" and mail "p+q" are sent as name=A%20B and mail=p%2Bq, so a plus sign
    ''' survives a query decoder that would read a bare + as a space.
    ''' </summary>
    Public Function addContactToUser(userId As String, token As String, deviceId As String, companyId As String, name As String, mail As String, locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' The new contact's name and mail go in the query string of an otherwise empty POST.
        Dim responseBody As String = callRESTfunction(baseURL + "users/contacts/new/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&name=" + Uri.EscapeDataString(If(name, "")) + "&mail=" + Uri.EscapeDataString(If(mail, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent addContactToUserDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            RaiseEvent addContactToUserDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub addContactToUser_async(userId As String, token As String, deviceId As String, companyId As String, name As String, mail As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() addContactToUser(userId, token, deviceId, companyId, name, mail, locale, largeRequest), Sub() RaiseEvent addContactToUserDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' Raised with the removal's basicResponse or Nothing, on the thread that ran
    ''' removeContactFromUser.
    ''' </summary>
    Public Event removeContactFromUserDidFinish(value As basicResponse)
    ''' <summary>
    ''' A mail of Nothing does not stop the request: it is sent as an empty mail= value, so callers
    ''' who want to avoid that must check before calling.
    ''' </summary>
    Public Function removeContactFromUser(userId As String, token As String, deviceId As String, companyId As String, mail As String, locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' Only mail identifies the contact to remove; no name is sent.
        Dim responseBody As String = callRESTfunction(baseURL + "users/contacts/remove/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&mail=" + Uri.EscapeDataString(If(mail, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent removeContactFromUserDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            RaiseEvent removeContactFromUserDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub removeContactFromUser_async(userId As String, token As String, deviceId As String, companyId As String, mail As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() removeContactFromUser(userId, token, deviceId, companyId, mail, locale, largeRequest), Sub() RaiseEvent removeContactFromUserDidFinish(Nothing)))
        thread.Start()
    End Sub

    Public Event updateContactFromUserDidFinish(value As basicResponse)
    ''' <summary>
    ''' Every key is present in each request, so name is resent even when only the mail changes, and
    ''' the query reads ...&amp;oldmail=...&amp;name=...&amp;mail=...&amp;locale=... in that order.
    ''' </summary>
    Public Function updateContactFromUser(userId As String, token As String, deviceId As String, companyId As String, oldmail As String, name As String, mail As String, locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' oldmail and mail are sent as separate keys, so passing the same address for both is
        ' allowed here and is left to the server.
        Dim responseBody As String = callRESTfunction(baseURL + "users/contacts/update/" + userId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&oldmail=" + Uri.EscapeDataString(If(oldmail, "")) + "&name=" + Uri.EscapeDataString(If(name, "")) + "&mail=" + Uri.EscapeDataString(If(mail, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent updateContactFromUserDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            RaiseEvent updateContactFromUserDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub updateContactFromUser_async(userId As String, token As String, deviceId As String, companyId As String, oldmail As String, name As String, mail As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() updateContactFromUser(userId, token, deviceId, companyId, oldmail, name, mail, locale, largeRequest), Sub() RaiseEvent updateContactFromUserDidFinish(Nothing)))
        ' oldmail comes before name and mail in both forms, so positional callers pass the old
        ' address before the new one.
        thread.Start()
    End Sub

    ''' <summary>
    ''' Raised with the parsed companyListResponse, the one event in this class with that type; the
    ''' single-company call raises getCompanyInfoDidFinish with a companyResponse instead.
    ''' </summary>
    Public Event getCompaniesToWhichUserBelongsDidFinish(value As companyListResponse)
    Public Function getCompaniesToWhichUserBelongs(token As String, deviceId As String, locale As String, Optional ByVal largeRequest As Boolean = False) As companyListResponse
        ' No user or company id is sent; the token is the only thing identifying whose companies
        ' are listed.
        Dim responseBody As String = callRESTfunction(baseURL + "users/userCompanies/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "GET", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent getCompaniesToWhichUserBelongsDidFinish(Nothing)
            Return New companyListResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(companyListResponse), dict)

            RaiseEvent getCompaniesToWhichUserBelongsDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' Only three values and largeRequest are forwarded, because this call needs no id.
    ''' </summary>
    Public Sub getCompaniesToWhichUserBelongs_async(token As String, deviceId As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getCompaniesToWhichUserBelongs(token, deviceId, locale, largeRequest), Sub() RaiseEvent getCompaniesToWhichUserBelongsDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' Reading company settings yields a companyResponse, while setCompanyInfo, which writes them,
    ''' reports only a basicResponse through its own event.
    ''' </summary>
    Public Event getCompanyInfoDidFinish(value As companyResponse)
    ''' <summary>
    ''' Unlike most calls here, locale comes before companyId, in both the signature and the query
    ''' string, so positional callers must keep that order.
    ''' </summary>
    Public Function getCompanyInfo(token As String, deviceId As String, locale As String, companyId As String, Optional ByVal largeRequest As Boolean = False) As companyResponse
        ' Example: locale "en" and companyId "7" give ...&locale=en&companyId=7. A caller who
        ' swaps the last two positional arguments sends locale=7&companyId=en, and nothing here
        ' raises an error.
        Dim responseBody As String = callRESTfunction(baseURL + "users/companyInfo/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")), "GET", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent getCompanyInfoDidFinish(Nothing)
            Return New companyResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(companyResponse), dict)

            RaiseEvent getCompanyInfoDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' The _async form also keeps locale before companyId, matching getCompanyInfo.
    ''' </summary>
    Public Sub getCompanyInfo_async(token As String, deviceId As String, locale As String, companyId As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() getCompanyInfo(token, deviceId, locale, companyId, largeRequest), Sub() RaiseEvent getCompanyInfoDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' A Nothing argument leaves it unknown whether the settings were stored.
    ''' </summary>
    Public Event setCompanyInfoDidFinish(value As basicResponse)
    ''' <summary>
    ''' The parameters run token, deviceId, locale, companyId and then the four SMTP values, the
    ''' same prefix as getCompanyInfo. Each SMTP value is escaped, so a password containing &amp; or
    ''' = stays one value; for example "a&amp;b" is sent as a%26b.
    ''' </summary>
    Public Function setCompanyInfo(token As String, deviceId As String, locale As String, companyId As String, smtpServer As String, smtpUser As String, smtpPassword As String, smtpIsSSL As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' Every SMTP setting, smtpPassword included, goes in the query string and the POST body is
        ' empty. smtpIsSSL is a string sent as given.
        Dim responseBody As String = callRESTfunction(baseURL + "users/setCompanyInfo/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&smtpServer=" + Uri.EscapeDataString(If(smtpServer, "")) + "&smtpUser=" + Uri.EscapeDataString(If(smtpUser, "")) + "&smtpPassword=" + Uri.EscapeDataString(If(smtpPassword, "")) + "&smtpIsSSL=" + Uri.EscapeDataString(If(smtpIsSSL, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent setCompanyInfoDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            RaiseEvent setCompanyInfoDidFinish(_response)
            Return _response
        End If

    End Function
    ''' <summary>
    ''' All nine parameters, smtpPassword included, are held by the thread's lambda until the
    ''' request is built on the new thread.
    ''' </summary>
    Public Sub setCompanyInfo_async(token As String, deviceId As String, locale As String, companyId As String, smtpServer As String, smtpUser As String, smtpPassword As String, smtpIsSSL As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() setCompanyInfo(token, deviceId, locale, companyId, smtpServer, smtpUser, smtpPassword, smtpIsSSL, largeRequest), Sub() RaiseEvent setCompanyInfoDidFinish(Nothing)))
        thread.Start()
    End Sub

    ''' <summary>
    ''' Raised after the sign-in mail request with a basicResponse or Nothing; only that response
    ''' tells whether the request succeeded.
    ''' </summary>
    Public Event sendUserSignInMailDidFinish(value As basicResponse)
    ''' <summary>
    ''' recipientMail is joined unescaped, so Nothing yields the path users/users/signInMail//.
    ''' isMailbox is sent as the caller's string, for example "true" or "1", and Nothing becomes an
    ''' empty isMailbox=.
    ''' </summary>
    Public Function sendUserSignInMail(recipientMail As String, token As String, deviceId As String, companyId As String, locale As String, isMailbox As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' recipientMail is a path segment rather than a query value. isMailbox is a string sent
        ' unchanged.
        Dim responseBody As String = callRESTfunction(baseURL + "users/users/signInMail/" + recipientMail + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&isMailbox=" + Uri.EscapeDataString(If(isMailbox, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent sendUserSignInMailDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            RaiseEvent sendUserSignInMailDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub sendUserSignInMail_async(recipientMail As String, token As String, deviceId As String, companyId As String, locale As String, isMailbox As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() sendUserSignInMail(recipientMail, token, deviceId, companyId, locale, isMailbox, largeRequest), Sub() RaiseEvent sendUserSignInMailDidFinish(Nothing)))
        ' recipientMail is forwarded unchanged, so the path is built on the new thread exactly as
        ' the blocking call would build it.
        thread.Start()
    End Sub

    ''' <summary>
    ''' Has the same recipientMail-in-path shape as sendUserSignInMail but its own event, so
    ''' handlers for one are not called for the other.
    ''' </summary>
    Public Event sendTestMailDidFinish(value As basicResponse)
    ''' <summary>
    ''' Example: recipientMail "p" and companyId "7" give
    ''' users/users/testMail/p/?token=...&amp;companyId=7&amp;locale=...; the recipient is joined
    ''' unescaped, while companyId is escaped.
    ''' </summary>
    Public Function sendTestMail(recipientMail As String, token As String, deviceId As String, companyId As String, locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' recipientMail is a path segment here too. Unlike sendUserSignInMail, no isMailbox value
        ' is sent.
        Dim responseBody As String = callRESTfunction(baseURL + "users/users/testMail/" + recipientMail + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")), "POST", "", Nothing, True, , largeRequest)

        If responseBody = "" Then
            RaiseEvent sendTestMailDidFinish(Nothing)
            Return New basicResponse()
        Else
            Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
            jss.MaxJsonLength = int32.MaxValue - 3

            Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(responseBody)
            Dim _response As Object = deserializeDictionary(GetType(basicResponse), dict)

            RaiseEvent sendTestMailDidFinish(_response)
            Return _response
        End If

    End Function
    Public Sub sendTestMail_async(recipientMail As String, token As String, deviceId As String, companyId As String, locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New Thread(Sub() http.runAsyncCall(Sub() sendTestMail(recipientMail, token, deviceId, companyId, locale, largeRequest), Sub() RaiseEvent sendTestMailDidFinish(Nothing)))
        ' Once Start returns, this sub keeps no reference to the thread, which runs until the
        ' request, the parsing and the event are done.
        thread.Start()
    End Sub

End Class
End Namespace
