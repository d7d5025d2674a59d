' Wraps several chat endpoints of a REST service, each as a pair of methods: a blocking function
' and an _async sub that runs the same function on a new thread. Each blocking function builds a
' GET URL from http.baseURL, calls http.callRESTfunction, and parses the JSON reply with
' JavaScriptSerializer. The notification calls return the raw dictionary, while the conversation
' and message calls map it onto a typed response through http.deserializeDictionary. Every call
' raises its matching DidFinish event with the result or with Nothing, so an async caller only
' ever sees the outcome through that event.
Imports System.Web.Script.Serialization
Namespace API_GARRITO
Public Class chat

    ''' <summary>
    ''' Raised by BeginWaitNotification on every path, and also by the second lambda its _async
    ''' wrapper hands to runAsyncCall, both times with Nothing as the value.
    ''' </summary>
    Public Event BeginWaitNotificationDidFinish(value As System.Collections.Generic.Dictionary(Of String, Object))

    Public Function BeginWaitNotification(userId As String, companyId As String, token As String, deviceId As String, locale As String, callback As String, state As String, Optional largeRequest As Boolean = False) As System.Collections.Generic.Dictionary(Of String, Object)
        ' Only the query values are percent-encoded; userId goes into the path as given. Each
        ' If(x, "") turns Nothing into an empty string first, because Uri.EscapeDataString throws
        ' on Nothing. For example, companyId Nothing and token "a b" give
        ' "?companyId=&token=a%20b".
        Dim resp As String = http.callRESTfunction(http.baseURL & "chat/notifications/" & userId & "/?companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", callback, Nothing, True, Nothing, largeRequest)
        ' An empty reply skips parsing entirely, so listeners and the caller both get Nothing
        ' here.
        If resp = "" Then
            RaiseEvent BeginWaitNotificationDidFinish(Nothing)
            Return Nothing
        Else
            Dim json_serializer As JavaScriptSerializer = New JavaScriptSerializer()
            ' Lifts JavaScriptSerializer's default length cap, so long replies are not rejected
            ' while they are parsed.
            json_serializer.MaxJsonLength = Int32.MaxValue - 3
            ' DeserializeObject returns Object, and this assignment only succeeds when the reply's
            ' top level is a JSON object.
            Dim value As System.Collections.Generic.Dictionary(Of String, Object) = json_serializer.DeserializeObject(resp)
            RaiseEvent BeginWaitNotificationDidFinish(value)
            Return value
        End If
    End Function

    Public Sub BeginWaitNotification_async(userId As String, companyId As String, token As String, deviceId As String, locale As String, callback As String, state As String, Optional largeRequest As Boolean = False)
        ' Every call starts a fresh thread and nothing waits on it, so the method returns at once.
        ' On success the event is raised by the inner BeginWaitNotification call on that thread,
        ' not on the caller's thread.
        Dim T As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() BeginWaitNotification(userId, companyId, token, deviceId, locale, callback, state, largeRequest), Sub() RaiseEvent BeginWaitNotificationDidFinish(Nothing)))
        T.Start()
    End Sub


    Public Event BeginWaitNotificationFastDidFinish(value As System.Collections.Generic.Dictionary(Of String, Object))

    Public Function BeginWaitNotificationFast(userId As String, companyId As String, token As String, deviceId As String, locale As String, callback As String, state As String, Optional largeRequest As Boolean = False) As System.Collections.Generic.Dictionary(Of String, Object)
        ' Identical to BeginWaitNotification except for the "chat/fastNotifications/" path segment
        ' and the event it raises.
        Dim resp As String = http.callRESTfunction(http.baseURL & "chat/fastNotifications/" & userId & "/?companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", callback, Nothing, True, Nothing, largeRequest)
        If resp = "" Then
            RaiseEvent BeginWaitNotificationFastDidFinish(Nothing)
            Return Nothing
        Else
            Dim json_serializer As JavaScriptSerializer = New JavaScriptSerializer()
            json_serializer.MaxJsonLength = Int32.MaxValue - 3
            Dim value As System.Collections.Generic.Dictionary(Of String, Object) = json_serializer.DeserializeObject(resp)
            RaiseEvent BeginWaitNotificationFastDidFinish(value)
            Return value
        End If
    End Function

    Public Sub BeginWaitNotificationFast_async(userId As String, companyId As String, token As String, deviceId As String, locale As String, callback As String, state As String, Optional largeRequest As Boolean = False)
        ' Same threading pattern as BeginWaitNotification_async, feeding
        ' BeginWaitNotificationFastDidFinish instead.
        Dim T As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() BeginWaitNotificationFast(userId, companyId, token, deviceId, locale, callback, state, largeRequest), Sub() RaiseEvent BeginWaitNotificationFastDidFinish(Nothing)))
        T.Start()
    End Sub


    Public Event sendMessageToUsersDidFinish(value As chatSingleMessageResponse)

    ''' <summary>
    ''' The recipient and attachment lists are comma-separated strings, for example "12,40". They
    ''' are concatenated into the path as given, and percent-encoded into the query.
    ''' </summary>
    Public Function sendMessageToUsers(userId As String, recipientUserIdsSeparatedByComma As String, companyId As String, token As String, deviceId As String, locale As String, attachedFileIdsSeparatedByComma As String, message As String, Optional largeRequest As Boolean = False) As chatSingleMessageResponse
        ' The callback argument is passed as "" here, unlike the notification calls. The message
        ' text travels in the query string of a GET, for instance "hi there" as
        ' "message=hi%20there".
        Dim resp As String = http.callRESTfunction(http.baseURL & "chat/conversations/messages/send/" & userId & "/" & recipientUserIdsSeparatedByComma & "/?companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&attachedFileIdsSeparatedByComma=" & Uri.EscapeDataString(If(attachedFileIdsSeparatedByComma, "")) & "&message=" & Uri.EscapeDataString(If(message, "")) & "", "GET", "", Nothing, True, Nothing, largeRequest)
        ' On an empty reply the event carries Nothing, but the caller gets a new, empty
        ' chatSingleMessageResponse. Listeners must therefore handle Nothing, while direct callers
        ' never receive it from this branch.
        If resp = "" Then
            RaiseEvent sendMessageToUsersDidFinish(Nothing)
            Return New chatSingleMessageResponse
        Else
            Dim json_serializer As JavaScriptSerializer = New JavaScriptSerializer()
            json_serializer.MaxJsonLength = Int32.MaxValue - 3
            Dim dict As System.Collections.Generic.Dictionary(Of String, Object) = json_serializer.DeserializeObject(resp)
            ' Converts the parsed dictionary into a chatSingleMessageResponse. The result is held
            ' as Object, so it is only converted to the declared type when raised and returned.
            Dim value As Object = http.deserializeDictionary(GetType(chatSingleMessageResponse), dict)
            RaiseEvent sendMessageToUsersDidFinish(value)
            Return value
        End If
    End Function

    Public Sub sendMessageToUsers_async(userId As String, recipientUserIdsSeparatedByComma As String, companyId As String, token As String, deviceId As String, locale As String, attachedFileIdsSeparatedByComma As String, message As String, Optional largeRequest As Boolean = False)
        ' The recipient and attachment strings are captured as given and reach the URL unchanged
        ' on the worker thread.
        Dim T As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() sendMessageToUsers(userId, recipientUserIdsSeparatedByComma, companyId, token, deviceId, locale, attachedFileIdsSeparatedByComma, message, largeRequest), Sub() RaiseEvent sendMessageToUsersDidFinish(Nothing)))
        T.Start()
    End Sub


    Public Event getConversationsDidFinish(value As chatconversationResponse)

    Public Function getConversations(userId As String, companyId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False) As chatconversationResponse
        ' Takes no paging arguments, so the URL is simply "chat/conversations/" plus the userId
        ' and the encoded session values.
        Dim resp As String = http.callRESTfunction(http.baseURL & "chat/conversations/" & userId & "/?companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, Nothing, largeRequest)
        If resp = "" Then
            RaiseEvent getConversationsDidFinish(Nothing)
            ' Same split as sendMessageToUsers: Nothing goes to listeners, and an empty
            ' chatconversationResponse is returned.
            Return New chatconversationResponse
        Else
            Dim json_serializer As JavaScriptSerializer = New JavaScriptSerializer()
            json_serializer.MaxJsonLength = Int32.MaxValue - 3
            Dim dict As System.Collections.Generic.Dictionary(Of String, Object) = json_serializer.DeserializeObject(resp)
            Dim value As Object = http.deserializeDictionary(GetType(chatconversationResponse), dict)
            RaiseEvent getConversationsDidFinish(value)
            Return value
        End If
    End Function

    Public Sub getConversations_async(userId As String, companyId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False)
        ' Raises getConversationsDidFinish either from the inner call or, with Nothing, from the
        ' second lambda given to runAsyncCall.
        Dim T As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getConversations(userId, companyId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getConversationsDidFinish(Nothing)))
        T.Start()
    End Sub


    Public Event getMessagesFromConversationDidFinish(value As chatmessageResponse)

    ''' <summary>
    ''' offset and numberOfResults are strings and are encoded into the query as they are. For
    ''' example, userId "7", recipientUserId "9", offset "0" and numberOfResults "20" produce
    ''' "chat/conversations/messages/7/9/?companyId=…&amp;offset=0&amp;numberOfResults=20".
    ''' </summary>
    Public Function getMessagesFromConversation(userId As String, recipientUserId As String, companyId As String, token As String, deviceId As String, locale As String, offset As String, numberOfResults As String, Optional largeRequest As Boolean = False) As chatmessageResponse
        Dim resp As String = http.callRESTfunction(http.baseURL & "chat/conversations/messages/" & userId & "/" & recipientUserId & "/?companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "", "GET", "", Nothing, True, Nothing, largeRequest)
        If resp = "" Then
            RaiseEvent getMessagesFromConversationDidFinish(Nothing)
            ' An empty reply returns an empty chatmessageResponse to the caller, while the event
            ' receives Nothing.
            Return New chatmessageResponse
        Else
            Dim json_serializer As JavaScriptSerializer = New JavaScriptSerializer()
            json_serializer.MaxJsonLength = Int32.MaxValue - 3
            Dim dict As System.Collections.Generic.Dictionary(Of String, Object) = json_serializer.DeserializeObject(resp)
            Dim value As Object = http.deserializeDictionary(GetType(chatmessageResponse), dict)
            RaiseEvent getMessagesFromConversationDidFinish(value)
            Return value
        End If
    End Function

    Public Sub getMessagesFromConversation_async(userId As String, recipientUserId As String, companyId As String, token As String, deviceId As String, locale As String, offset As String, numberOfResults As String, Optional largeRequest As Boolean = False)
        ' All eight arguments plus largeRequest are captured by the lambda, so changing a caller's
        ' variables after this returns does not affect the request.
        Dim T As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getMessagesFromConversation(userId, recipientUserId, companyId, token, deviceId, locale, offset, numberOfResults, largeRequest), Sub() RaiseEvent getMessagesFromConversationDidFinish(Nothing)))
        T.Start()
    End Sub

End Class
End Namespace
