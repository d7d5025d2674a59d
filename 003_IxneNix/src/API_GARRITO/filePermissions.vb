' Wraps twelve file-permission endpoints of a REST server. Each endpoint gets a blocking function,
' a matching DidFinish event, and an _async sub that runs the function on a new thread. Every
' function builds a URL from http.baseURL, path segments and percent-encoded query values, then
' sends it through http.callRESTfunction with an empty body. A non-empty JSON reply is turned into
' a typed response object through JavaScriptSerializer and http.deserializeDictionary, and that
' same object is both passed to the event and returned. The class has no fields besides its
' events, so calls need no setup and no particular order.
Imports System.Web.Script.Serialization
Namespace API_GARRITO
    ''' <summary>
    ''' An instance holds only the handler lists of its events. A handler attached to one event is
    ''' called for every call of that endpoint made through the instance. No request data travels
    ''' with the event value, so overlapping calls cannot be told apart by their handlers.
    ''' </summary>
    Public Class filePermissions

        ''' <summary>
        ''' POSTs to filePermissions/addToUser/{companyId}/{userId}/ with view, modify and delete
        ''' rights for the listed files. The rights are strings passed through unchanged, so their
        ''' format is whatever the server accepts. Example: companyId "c1", userId "u7", token "a b"
        ''' and fileIdsSeparatedByComma "3,4" give a URL ending in
        ''' addToUser/c1/u7/?token=a%20b&amp;deviceId=...&amp;fileIdsSeparatedByComma=3%2C4.
        ''' EscapeDataString turns the space into %20 and the comma into %2C.
        ''' </summary>
        Public Function addOrUpdatePermissionToUser(ByVal companyId As String, ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal canView As String, ByVal canModify As String, ByVal canDelete As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' Path values are joined into the URL as given and query values percent-encoded, and
            ' the POST body is empty. A path value must already be URL-safe: a "/", "#" or "?"
            ' inside an id would split or cut the URL.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/addToUser/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&canView=" & Uri.EscapeDataString(If(canView, "")) & "&canModify=" & Uri.EscapeDataString(If(canModify, "")) & "&canDelete=" & Uri.EscapeDataString(If(canDelete, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            ' An empty string cannot be parsed as JSON, so this case is settled before the
            ' serializer is created.
            If callResult = "" Then
                RaiseEvent addOrUpdatePermissionToUserDidFinish(Nothing)
                ' Returning a fresh object means a synchronous caller gets a non-Nothing
                ' basicResponse even for an empty reply, with its members left at their defaults.
                ' Event handlers still receive Nothing in this case and must check for it.
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                ' Raising the limit to Int32.MaxValue - 3 (2147483644 characters) lets very long
                ' replies be parsed instead of rejected for length. A new serializer is made per
                ' call, so concurrent _async calls never share one.
                jss.MaxJsonLength = Int32.MaxValue - 3
                ' The reply must be a JSON object at the top level. For an array or a plain value,
                ' DeserializeObject returns something that is not a Dictionary, and the assignment
                ' throws. Malformed JSON also throws. In both cases the exception leaves the
                ' function and no event is raised here (the _async sub then raises it with Nothing).
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' deserializeDictionary is handed the target type and the parsed dictionary. Its
                ' result is held as Object and narrowed to basicResponse by the implicit
                ' conversions on RaiseEvent and Return, which the language permits only with
                ' Option Strict Off.
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                ' RaiseEvent runs every handler synchronously before Return. Handlers therefore
                ' finish on the same thread that ran this function, before the caller sees the
                ' value.
                RaiseEvent addOrUpdatePermissionToUserDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Receives the parsed reply, or Nothing when the reply was empty. It is raised from
        ''' whatever thread ran the function, so a UI handler must marshal back to its own thread
        ''' itself.
        ''' </summary>
        Public Event addOrUpdatePermissionToUserDidFinish(ByVal value As basicResponse)

        ''' <summary>
        ''' Returns at once and gives no result. The outcome reaches the caller only through
        ''' addOrUpdatePermissionToUserDidFinish.
        ''' </summary>
        Public Sub addOrUpdatePermissionToUser_async(ByVal companyId As String, ByVal userId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal canView As String, ByVal canModify As String, ByVal canDelete As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' The lambdas capture the ByVal parameter copies, so changing the caller's variables
            ' after this sub returns does not alter the request that gets sent.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addOrUpdatePermissionToUser(companyId, userId, token, deviceId, fileIdsSeparatedByComma, canView, canModify, canDelete, locale, largeRequest), Sub() RaiseEvent addOrUpdatePermissionToUserDidFinish(Nothing)))
            ' A Thread made with New is a foreground thread by default, so a request still in
            ' progress keeps the process alive until it returns. The thread object is local and
            ' not returned, so the caller has nothing to join or abort.
            newThread.Start()
        End Sub

        ''' <summary>
        ''' POSTs to filePermissions/removeFromAllUsers/{companyId}/. No user id is sent; only the
        ''' company in the path and the file list in the query define the request.
        ''' </summary>
        Public Function removePermissionFromAllUsers(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' A path argument that is Nothing concatenates as an empty string. For example,
            ' companyId Nothing yields .../removeFromAllUsers//?token=..., which leaves an empty
            ' segment in the URL.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/removeFromAllUsers/" & companyId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            ' Same empty-reply rule as the other calls: the event gets Nothing, and the caller
            ' gets a new basicResponse.
            If callResult = "" Then
                RaiseEvent removePermissionFromAllUsersDidFinish(Nothing)
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                RaiseEvent removePermissionFromAllUsersDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Raised with Nothing or with the parsed basicResponse, on the thread that ran
        ''' removePermissionFromAllUsers.
        ''' </summary>
        Public Event removePermissionFromAllUsersDidFinish(ByVal value As basicResponse)

        Public Sub removePermissionFromAllUsers_async(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Each call starts its own thread. Two quick calls can therefore finish in either
            ' order, and their events arrive in that order.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removePermissionFromAllUsers(companyId, token, deviceId, fileIdsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent removePermissionFromAllUsersDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' GETs filePermissions/user/{companyId}/{fileId}/ and returns the per-user permissions for
        ''' one file. Unlike the add and remove calls, it takes a single file id, placed in the path
        ''' rather than the query.
        ''' </summary>
        Public Function getUsersPermissionsForFile(ByVal companyId As String, ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As userFilePermissionResponse
            ' Read calls differ from the others only in the "GET" verb and the absence of rights
            ' parameters. The body stays empty, and the trailing Nothing, True, 0 are the same as
            ' in every call here.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/user/" & companyId & "/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "GET", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent getUsersPermissionsForFileDidFinish(Nothing)
                ' The empty-reply result is a userFilePermissionResponse with default members, not
                ' Nothing.
                Return New userFilePermissionResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' The target type passed to deserializeDictionary is what makes this reply a
                ' userFilePermissionResponse. The JSON handling is otherwise identical to the POST
                ' calls.
                Dim result As Object = http.deserializeDictionary(GetType(userFilePermissionResponse), dict)
                RaiseEvent getUsersPermissionsForFileDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Carries a userFilePermissionResponse, or Nothing, to handlers of
        ''' getUsersPermissionsForFile calls.
        ''' </summary>
        Public Event getUsersPermissionsForFileDidFinish(ByVal value As userFilePermissionResponse)

        Public Sub getUsersPermissionsForFile_async(ByVal companyId As String, ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Works like the other _async subs: the synchronous function runs on a new thread, and
            ' the second lambda reports Nothing through the same event.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUsersPermissionsForFile(companyId, fileId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getUsersPermissionsForFileDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' Group counterpart of addOrUpdatePermissionToUser. It sends the same query parameters but
        ''' POSTs to filePermissions/addToGroup/{companyId}/{groupId}/.
        ''' </summary>
        Public Function addOrUpdatePermissionToGroup(ByVal companyId As String, ByVal groupId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal canView As String, ByVal canModify As String, ByVal canDelete As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' Example: groupId "g2" with canView "1", canModify "0" and canDelete "0" gives
            ' .../addToGroup/c1/g2/?...&canView=1&canModify=0&canDelete=0&locale=..., as plain
            ' digits need no escaping.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/addToGroup/" & companyId & "/" & groupId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&canView=" & Uri.EscapeDataString(If(canView, "")) & "&canModify=" & Uri.EscapeDataString(If(canModify, "")) & "&canDelete=" & Uri.EscapeDataString(If(canDelete, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent addOrUpdatePermissionToGroupDidFinish(Nothing)
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' Yields basicResponse, the same type the user variant returns. Handlers written
                ' for one can be reused for the other's event.
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                RaiseEvent addOrUpdatePermissionToGroupDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Raised after each addOrUpdatePermissionToGroup call with the reply or Nothing.
        ''' </summary>
        Public Event addOrUpdatePermissionToGroupDidFinish(ByVal value As basicResponse)

        Public Sub addOrUpdatePermissionToGroup_async(ByVal companyId As String, ByVal groupId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal canView As String, ByVal canModify As String, ByVal canDelete As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Argument order in this lambda must match the function signature, because all the
            ' string parameters share one type and a swap would still compile.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addOrUpdatePermissionToGroup(companyId, groupId, token, deviceId, fileIdsSeparatedByComma, canView, canModify, canDelete, locale, largeRequest), Sub() RaiseEvent addOrUpdatePermissionToGroupDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' POSTs to filePermissions/removeFromAllGroups/{companyId}/. As with the users variant,
        ''' only companyId and the query file list shape the request.
        ''' </summary>
        Public Function removePermissionFromAllGroups(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' A fileIdsSeparatedByComma of Nothing becomes an empty query value
            ' (fileIdsSeparatedByComma=), not a missing parameter, because of If(..., "").
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/removeFromAllGroups/" & companyId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent removePermissionFromAllGroupsDidFinish(Nothing)
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                RaiseEvent removePermissionFromAllGroupsDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Raised with the removal reply or Nothing.
        ''' </summary>
        Public Event removePermissionFromAllGroupsDidFinish(ByVal value As basicResponse)

        Public Sub removePermissionFromAllGroups_async(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Runs removePermissionFromAllGroups off the calling thread; nothing is returned to
            ' the caller.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removePermissionFromAllGroups(companyId, token, deviceId, fileIdsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent removePermissionFromAllGroupsDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' GETs filePermissions/group/{companyId}/{fileId}/ and returns group permissions for one
        ''' file, mirroring getUsersPermissionsForFile.
        ''' </summary>
        Public Function getGroupsPermissionsForFile(ByVal companyId As String, ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As groupFilePermissionResponse
            ' Only token, deviceId and locale go in the query; the file is identified by the path
            ' alone.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/group/" & companyId & "/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "GET", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent getGroupsPermissionsForFileDidFinish(Nothing)
                ' An empty reply gives a groupFilePermissionResponse with default members.
                Return New groupFilePermissionResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' Converted to groupFilePermissionResponse and narrowed on Return like the other
                ' typed results.
                Dim result As Object = http.deserializeDictionary(GetType(groupFilePermissionResponse), dict)
                RaiseEvent getGroupsPermissionsForFileDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Handlers receive Nothing both for an empty reply and, through the _async fallback, when
        ''' the call did not complete.
        ''' </summary>
        Public Event getGroupsPermissionsForFileDidFinish(ByVal value As groupFilePermissionResponse)

        Public Sub getGroupsPermissionsForFile_async(ByVal companyId As String, ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getGroupsPermissionsForFile(companyId, fileId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getGroupsPermissionsForFileDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' POSTs default rights for several users to
        ''' filePermissions/addDefaultToUser/{companyId}/{userIdSeparatedByComma}/{senderUserId}/.
        ''' The user list sits in the path and the three rights lists in the query. Example: "u1,u2"
        ''' and senderUserId "s9" give addDefaultToUser/c1/u1,u2/s9/ with the commas left raw.
        ''' canViewSeparatedByComma "1,0", by contrast, is sent as 1%2C0.
        ''' </summary>
        Public Function addOrUpdateDefaultPermissionToUser(ByVal companyId As String, ByVal userIdSeparatedByComma As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal canViewSeparatedByComma As String, ByVal canModifySeparatedByComma As String, ByVal canDeleteSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' No file ids are sent here, unlike the non-default calls. The request names users and
            ' a sender only.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/addDefaultToUser/" & companyId & "/" & userIdSeparatedByComma & "/" & senderUserId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&canViewSeparatedByComma=" & Uri.EscapeDataString(If(canViewSeparatedByComma, "")) & "&canModifySeparatedByComma=" & Uri.EscapeDataString(If(canModifySeparatedByComma, "")) & "&canDeleteSeparatedByComma=" & Uri.EscapeDataString(If(canDeleteSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent addOrUpdateDefaultPermissionToUserDidFinish(Nothing)
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' Parsed into basicResponse like every write call in this class.
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                RaiseEvent addOrUpdateDefaultPermissionToUserDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Raised with the reply of addOrUpdateDefaultPermissionToUser, or Nothing.
        ''' </summary>
        Public Event addOrUpdateDefaultPermissionToUserDidFinish(ByVal value As basicResponse)

        Public Sub addOrUpdateDefaultPermissionToUser_async(ByVal companyId As String, ByVal userIdSeparatedByComma As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal canViewSeparatedByComma As String, ByVal canModifySeparatedByComma As String, ByVal canDeleteSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Same ten arguments as the function, forwarded in the same order, including the
            ' sender id between the user list and the token.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addOrUpdateDefaultPermissionToUser(companyId, userIdSeparatedByComma, senderUserId, token, deviceId, canViewSeparatedByComma, canModifySeparatedByComma, canDeleteSeparatedByComma, locale, largeRequest), Sub() RaiseEvent addOrUpdateDefaultPermissionToUserDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' POSTs to filePermissions/removeDefaultFromAllUsers/{companyId}/{senderUserId}/. It
        ''' carries no user list or rights, so only the company and sender define it.
        ''' </summary>
        Public Function removeDefaultPermissionFromAllUsers(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' A senderUserId of Nothing leaves the URL ending in {companyId}//?token=..., since
            ' both path values are concatenated without a check.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/removeDefaultFromAllUsers/" & companyId & "/" & senderUserId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent removeDefaultPermissionFromAllUsersDidFinish(Nothing)
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                RaiseEvent removeDefaultPermissionFromAllUsersDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Raised with the removal reply or Nothing.
        ''' </summary>
        Public Event removeDefaultPermissionFromAllUsersDidFinish(ByVal value As basicResponse)

        Public Sub removeDefaultPermissionFromAllUsers_async(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Starts the removal on its own thread; the sub returns before the request is sent.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeDefaultPermissionFromAllUsers(companyId, senderUserId, token, deviceId, locale, largeRequest), Sub() RaiseEvent removeDefaultPermissionFromAllUsersDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' GETs filePermissions/userDefault/{companyId}/{senderUserId}/ and returns the stored
        ''' default user permissions for that sender.
        ''' </summary>
        Public Function getDefaultUsersPermissions(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As userDefaultPermissionResponse
            ' Same three query parameters as the other read calls, each defaulting to an empty
            ' value when Nothing is passed.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/userDefault/" & companyId & "/" & senderUserId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "GET", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent getDefaultUsersPermissionsDidFinish(Nothing)
                ' An empty reply gives a userDefaultPermissionResponse with default members.
                Return New userDefaultPermissionResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' The reply becomes a userDefaultPermissionResponse; the rest of the parse path is
                ' shared with every other function.
                Dim result As Object = http.deserializeDictionary(GetType(userDefaultPermissionResponse), dict)
                RaiseEvent getDefaultUsersPermissionsDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Receives the userDefaultPermissionResponse, or Nothing.
        ''' </summary>
        Public Event getDefaultUsersPermissionsDidFinish(ByVal value As userDefaultPermissionResponse)

        Public Sub getDefaultUsersPermissions_async(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Launches getDefaultUsersPermissions on a new foreground thread.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getDefaultUsersPermissions(companyId, senderUserId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getDefaultUsersPermissionsDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' Group counterpart of addOrUpdateDefaultPermissionToUser. It POSTs to
        ''' filePermissions/addDefaultToGroup/{companyId}/{groupIdSeparatedByComma}/{senderUserId}/
        ''' with the same three comma-separated rights lists in the query.
        ''' </summary>
        Public Function addOrUpdateDefaultPermissionToGroup(ByVal companyId As String, ByVal groupIdSeparatedByComma As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal canViewSeparatedByComma As String, ByVal canModifySeparatedByComma As String, ByVal canDeleteSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' The group id list is joined into the path as given, while each rights list is
            ' percent-encoded. For example, "g1,g2" stays as g1,g2, whereas a rights list "1,1"
            ' becomes 1%2C1.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/addDefaultToGroup/" & companyId & "/" & groupIdSeparatedByComma & "/" & senderUserId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&canViewSeparatedByComma=" & Uri.EscapeDataString(If(canViewSeparatedByComma, "")) & "&canModifySeparatedByComma=" & Uri.EscapeDataString(If(canModifySeparatedByComma, "")) & "&canDeleteSeparatedByComma=" & Uri.EscapeDataString(If(canDeleteSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent addOrUpdateDefaultPermissionToGroupDidFinish(Nothing)
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' Parsed into basicResponse.
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                RaiseEvent addOrUpdateDefaultPermissionToGroupDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Raised with the reply of addOrUpdateDefaultPermissionToGroup, or Nothing.
        ''' </summary>
        Public Event addOrUpdateDefaultPermissionToGroupDidFinish(ByVal value As basicResponse)

        Public Sub addOrUpdateDefaultPermissionToGroup_async(ByVal companyId As String, ByVal groupIdSeparatedByComma As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal canViewSeparatedByComma As String, ByVal canModifySeparatedByComma As String, ByVal canDeleteSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Forwards all ten arguments to the synchronous function on a new thread.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addOrUpdateDefaultPermissionToGroup(companyId, groupIdSeparatedByComma, senderUserId, token, deviceId, canViewSeparatedByComma, canModifySeparatedByComma, canDeleteSeparatedByComma, locale, largeRequest), Sub() RaiseEvent addOrUpdateDefaultPermissionToGroupDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' POSTs to filePermissions/removeDefaultFromAllGroup/{companyId}/{senderUserId}/, with the
        ''' path written exactly as it appears in the URL below. No group list or rights are sent.
        ''' </summary>
        Public Function removeDefaultPermissionFromAllGroups(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
            ' Only token, deviceId and locale go in the query.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/removeDefaultFromAllGroup/" & companyId & "/" & senderUserId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "POST", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent removeDefaultPermissionFromAllGroupsDidFinish(Nothing)
                Return New basicResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                Dim result As Object = http.deserializeDictionary(GetType(basicResponse), dict)
                RaiseEvent removeDefaultPermissionFromAllGroupsDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Raised with the removal reply or Nothing.
        ''' </summary>
        Public Event removeDefaultPermissionFromAllGroupsDidFinish(ByVal value As basicResponse)

        Public Sub removeDefaultPermissionFromAllGroups_async(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Runs removeDefaultPermissionFromAllGroups on its own thread.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeDefaultPermissionFromAllGroups(companyId, senderUserId, token, deviceId, locale, largeRequest), Sub() RaiseEvent removeDefaultPermissionFromAllGroupsDidFinish(Nothing)))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' GETs filePermissions/groupDefault/{companyId}/{senderUserId}/ and returns the default
        ''' group permissions for that sender, mirroring getDefaultUsersPermissions.
        ''' </summary>
        Public Function getDefaultGroupsPermissions(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As groupDefaultPermissionResponse
            ' Uses the GET verb with an empty body, like the three other read calls.
            Dim callResult As String = http.callRESTfunction(http.baseURL & "filePermissions/groupDefault/" & companyId & "/" & senderUserId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "" & "", "GET", "", Nothing, True, 0, largeRequest)
            If callResult = "" Then
                RaiseEvent getDefaultGroupsPermissionsDidFinish(Nothing)
                ' An empty reply gives a groupDefaultPermissionResponse with default members.
                Return New groupDefaultPermissionResponse
            Else
                Dim jss As New JavaScriptSerializer
                jss.MaxJsonLength = Int32.MaxValue - 3
                Dim dict As Dictionary(Of String, Object) = jss.DeserializeObject(callResult)
                ' The reply becomes a groupDefaultPermissionResponse.
                Dim result As Object = http.deserializeDictionary(GetType(groupDefaultPermissionResponse), dict)
                RaiseEvent getDefaultGroupsPermissionsDidFinish(result)
                Return result
            End If
        End Function
        ''' <summary>
        ''' Receives the groupDefaultPermissionResponse, or Nothing.
        ''' </summary>
        Public Event getDefaultGroupsPermissionsDidFinish(ByVal value As groupDefaultPermissionResponse)

        Public Sub getDefaultGroupsPermissions_async(ByVal companyId As String, ByVal senderUserId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
            ' Launches getDefaultGroupsPermissions on a new foreground thread; its outcome arrives
            ' only through getDefaultGroupsPermissionsDidFinish.
            Dim newThread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getDefaultGroupsPermissions(companyId, senderUserId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getDefaultGroupsPermissionsDidFinish(Nothing)))
            newThread.Start()
        End Sub

    End Class
End Namespace
