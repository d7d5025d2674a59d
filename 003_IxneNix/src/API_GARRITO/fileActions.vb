' Wraps a set of remote file, public-link, notification, tag, encryption, preview and library-row
' endpoints, all addressed as http.baseURL followed by "fileActions/", as blocking calls plus
' thread-started variants. Each function builds its address from raw path segments and an encoded
' query string, sends it through http.callRESTfunction with GET or POST, parses the JSON reply
' with JavaScriptSerializer, and converts the resulting dictionary into a typed response through
' http.deserializeDictionary. The class holds no fields, so calls share no state here beyond what
' http itself holds, such as baseURL, which is read afresh on every call. No call in this class
' depends on another having run first.
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Collections.Generic
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Threading
Namespace API_GARRITO
''' <summary>
''' Each operation here is a pair. The function calls the service, raises its DidFinish event and
''' returns the typed response. The _async sub starts a new thread that calls the function and
''' throws away the return value, so for _async callers the event is the only way to get the result.
''' Every argument is a string. Path values are added exactly as given, so they must already be
''' fit for a URL; query values are percent-encoded here.
''' </summary>
Public Class fileActions

   ''' <summary>
   ''' Raised once per removeFile call, on whichever thread ran the function. It carries the parsed
   ''' basicResponse on success, or Nothing when the reply was empty. Handlers run synchronously
   ''' inside the function, so a slow handler delays its return. Under removeFile_async, handlers
   ''' run on the worker thread rather than the caller's thread, so a UI handler has to marshal back
   ''' itself.
   ''' </summary>
   Public Event removeFileDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Sends a POST with an empty body and puts all five identifiers in the query.
   ''' fileIdsSeparatedByComma is a single string, so the caller must join a list of ids first; for
   ''' example "4,7" is sent as "4%2C7" after encoding.
   ''' </summary>
   Public Function removeFile(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' With token "t1", deviceID "d1", ids "4,7", locale "en" and companyId "c9", the address
       ' ends in
       ' removeFile/?token=t1&deviceID=d1&fileIdsSeparatedByComma=4%2C7&locale=en&companyId=c9.
       ' Each If(x, "") turns a Nothing argument into an empty value, so the key is still sent, as
       ' "token=", and EscapeDataString never receives Nothing. The trailing "" and the fixed
       ' arguments after the method name are the same in every call of this class.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/removeFile/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       ' In Visual Basic, comparing a string with "" is also true when the string is Nothing, so
       ' this branch covers both an empty reply and no reply at all.
       If temp = "" Then
           ' Handlers get Nothing here, while the direct caller gets a new, default-filled
           ' basicResponse on the next line. Code that must detect this case has to check for
           ' Nothing in the handler, or inspect the default fields of the returned object.
           RaiseEvent removeFileDidFinish(Nothing)
           Return New basicResponse
       End If
       ' MaxJsonLength is set to 2147483644, three below Int32.MaxValue. This lifts the
       ' serializer's default limit of 2097152 characters, so large replies are parsed instead of
       ' rejected. A fresh serializer is built on each call, so no serializer instance is shared
       ' between threads.
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       ' DeserializeObject turns a JSON object into a Dictionary(Of String, Object), with nested
       ' objects as further dictionaries and arrays as Object arrays. Invalid JSON makes it throw,
       ' and a top-level array or scalar makes the implicit conversion to a dictionary fail. In
       ' either case the exception leaves this function before any event is raised.
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       ' http.deserializeDictionary receives the target type and the parsed dictionary and returns
       ' the typed object. That one instance is both raised and returned, so a handler that
       ' changes its fields changes what the caller receives.
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       ' The event is raised before Return, so handlers see the result before the direct caller
       ' does. An exception thrown by a handler propagates out of removeFile, and the result is
       ' then never returned.
       RaiseEvent removeFileDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The sub returns as soon as the thread starts. An exception thrown by the request or by a
    ''' handler happens on the other thread and never reaches the code that called this sub.
    ''' </summary>
    Public Sub removeFile_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    ' The lambda captures the arguments as they are when this sub runs. Model.http.runAsyncCall
    ' receives two delegates: the first runs removeFile, which raises the event itself, and the
    ' second only raises the event with Nothing, the same signal the function sends for an empty
    ' reply. The thread is created with default settings, so it is a foreground thread and keeps
    ' the process alive until the request completes.
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeFile(token, deviceID, fileIdsSeparatedByComma, locale, companyId, largeRequest), Sub() RaiseEvent removeFileDidFinish(Nothing)))
    ' Each call starts its own thread, so two quick calls run in parallel and their events may
    ' arrive in either order. The event carries only the response, so handlers can tell calls
    ' apart only by its content.
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by removeFileDefinitive with the parsed result, or with Nothing when the reply is
   ''' empty. It is separate from removeFileDidFinish, so handlers of one never see the other's
   ''' results.
   ''' </summary>
   Public Event removeFileDefinitiveDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Uses the same query keys and the same POST with an empty body as removeFile; only the path
   ''' segment removeFileDefinitive differs. Both therefore accept the same comma-joined id string
   ''' and the same companyId.
   ''' </summary>
   Public Function removeFileDefinitive(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/removeFileDefinitive/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       ' An empty or Nothing reply sends Nothing to the handlers and returns a default
       ' basicResponse to the caller, as in removeFile.
       If temp = "" Then
           RaiseEvent removeFileDefinitiveDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent removeFileDefinitiveDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' In this thread-started form the direct caller gets no return value; the outcome reaches
    ''' callers only through removeFileDefinitiveDidFinish, raised on the worker thread.
    ''' </summary>
    Public Sub removeFileDefinitive_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeFileDefinitive(token, deviceID, fileIdsSeparatedByComma, locale, companyId, largeRequest), Sub() RaiseEvent removeFileDefinitiveDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Carries restoreFile's outcome. Nothing means either that the reply was empty or that the
   ''' second delegate given to runAsyncCall raised it.
   ''' </summary>
   Public Event restoreFileDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Unlike removeFile and removeFileDefinitive, this call sends no companyId. The query holds
   ''' only token, deviceID, the comma-joined ids and locale, and the body is empty.
   ''' </summary>
   Public Function restoreFile(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' Example: token "t1", deviceID "d1", ids "4,7" and locale "es" give
       ' restoreFile/?token=t1&deviceID=d1&fileIdsSeparatedByComma=4%2C7&locale=es.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/restoreFile/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent restoreFileDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent restoreFileDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The arguments keep restoreFile's order, with largeRequest last and optional, and the lambda
    ''' passes them straight through. Because every other argument is a string, a swapped pair would
    ''' still compile and be sent under the wrong keys.
    ''' </summary>
    Public Sub restoreFile_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() restoreFile(token, deviceID, fileIdsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent restoreFileDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with versionsMetadataListResponse rather than basicResponse, so handlers for this event
   ''' must accept that type.
   ''' </summary>
   Public Event restoreVersionOfDocumentDidFinish(ByVal value As versionsMetadataListResponse)
   ''' <summary>
   ''' Issues a GET, not a POST. fileId goes in as a path segment, the other values go in the query,
   ''' and the reply is parsed as a versionsMetadataListResponse.
   ''' </summary>
   Public Function restoreVersionOfDocument(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As versionsMetadataListResponse
       ' fileId is concatenated without encoding. Visual Basic's & turns Nothing into an empty
       ' string, so a Nothing fileId yields restoreVersionOfDocument//?token=... instead of an
       ' exception. The query key here is deviceId with a lower-case d, unlike the deviceID of the
       ' removal calls; keys are sent exactly as written.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/restoreVersionOfDocument/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent restoreVersionOfDocumentDidFinish(Nothing)
           ' An empty reply returns a new versionsMetadataListResponse, so a direct caller never
           ' gets Nothing from this function, although handlers do.
           Return New versionsMetadataListResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(versionsMetadataListResponse), dictionary)
       RaiseEvent restoreVersionOfDocumentDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' fileId comes first here, matching the function's order, while most other calls start with
    ''' token. All arguments are strings, so a mix-up would compile silently.
    ''' </summary>
    Public Sub restoreVersionOfDocument_async(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() restoreVersionOfDocument(fileId, token, deviceId, locale, companyId, largeRequest), Sub() RaiseEvent restoreVersionOfDocumentDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by removePublicLinks, whose address uses the segment removeLinks rather than the
   ''' method's own name.
   ''' </summary>
   Public Event removePublicLinksDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Takes link ids, not file ids, joined by commas in linkIdsSeparatedByComma. The POST body is
   ''' empty and no companyId is sent.
   ''' </summary>
   Public Function removePublicLinks(ByVal token As String, ByVal deviceID As String, ByVal linkIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' Example: linkIdsSeparatedByComma "L1,L2" is sent as linkIdsSeparatedByComma=L1%2CL2 to
       ' fileActions/removeLinks/.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/removeLinks/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&linkIdsSeparatedByComma=" & Uri.EscapeDataString(If(linkIdsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent removePublicLinksDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent removePublicLinksDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The thread-started twin takes the same four strings plus largeRequest, in the same order as
    ''' removePublicLinks.
    ''' </summary>
    Public Sub removePublicLinks_async(ByVal token As String, ByVal deviceID As String, ByVal linkIdsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removePublicLinks(token, deviceID, linkIdsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent removePublicLinksDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Carries a publicLinkResponse, the only event in this class of that type, rather than a
   ''' basicResponse.
   ''' </summary>
   Public Event addPublicLinkDidFinish(ByVal value As publicLinkResponse)
   ''' <summary>
   ''' password, expiryDateInUTC and message go into the query string percent-encoded. No date
   ''' format check happens here.
   ''' </summary>
   Public Function addPublicLink(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, ByVal expiryDateInUTC As String, ByVal message As String, ByVal fromUserId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As publicLinkResponse
       ' POSTs to publicLink/ with nine query values and an empty body. fromUserId appears only in
       ' this call. Example: message "Hi & bye" is sent as message=Hi%20%26%20bye, so the
       ' ampersand does not start a new parameter.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&password=" & Uri.EscapeDataString(If(password, "")) & "&expiryDateInUTC=" & Uri.EscapeDataString(If(expiryDateInUTC, "")) & "&message=" & Uri.EscapeDataString(If(message, "")) & "&fromUserId=" & Uri.EscapeDataString(If(fromUserId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent addPublicLinkDidFinish(Nothing)
           ' Returns a default publicLinkResponse for an empty reply, while the handlers have just
           ' received Nothing.
           Return New publicLinkResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(publicLinkResponse), dictionary)
       RaiseEvent addPublicLinkDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' Takes ten parameters, all strings except largeRequest, passed through in order. A swapped
    ''' password and message would compile and be sent under each other's keys.
    ''' </summary>
    Public Sub addPublicLink_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, ByVal expiryDateInUTC As String, ByVal message As String, ByVal fromUserId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addPublicLink(token, deviceID, fileIdsSeparatedByComma, password, expiryDateInUTC, message, fromUserId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent addPublicLinkDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with publicLinkForEndUserResponse, a different type from the publicLinkResponse that
   ''' addPublicLink produces.
   ''' </summary>
   Public Event getPublicLinkDidFinish(ByVal value As publicLinkForEndUserResponse)
   ''' <summary>
   ''' One of two calls in this class that send no token or deviceID; the request rests on linkId in
   ''' the path and on the password, jsoninfo and recipientMail query values. It is a GET against
   ''' publicLink/{linkId}/, while addPublicLink POSTs to publicLink/ without an id.
   ''' </summary>
   Public Function getPublicLink(ByVal linkId As String, ByVal password As String, ByVal jsoninfo As String, ByVal recipientMail As String, Optional ByVal largeRequest As Boolean = False) As publicLinkForEndUserResponse
       ' jsoninfo is JSON text placed in the query, percent-encoded so that "{", "\"" and "&"
       ' do not split it.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/" & linkId & "/?password=" & Uri.EscapeDataString(If(password, "")) & "&jsoninfo=" & Uri.EscapeDataString(If(jsoninfo, "")) & "&recipientMail=" & Uri.EscapeDataString(If(recipientMail, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       ' A Nothing reply also lands here and returns a default publicLinkForEndUserResponse.
       If temp = "" Then
           RaiseEvent getPublicLinkDidFinish(Nothing)
           Return New publicLinkForEndUserResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(publicLinkForEndUserResponse), dictionary)
       RaiseEvent getPublicLinkDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The parameter order matches getPublicLink, with linkId first and largeRequest last.
    ''' </summary>
    Public Sub getPublicLink_async(ByVal linkId As String, ByVal password As String, ByVal jsoninfo As String, ByVal recipientMail As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getPublicLink(linkId, password, jsoninfo, recipientMail, largeRequest), Sub() RaiseEvent getPublicLinkDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by addAttemptToPublicLink with a basicResponse, or with Nothing for an empty reply.
   ''' </summary>
   Public Event addAttemptToPublicLinkDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' The other call in this class without token or deviceID. attempts is a string sent as given,
   ''' so the caller must format a count; for example "3" is sent as attempts=3.
   ''' </summary>
   Public Function addAttemptToPublicLink(ByVal linkId As String, ByVal attempts As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' linkId is a raw path segment under publicLink/update/, so a "/" or "?" inside it would
       ' change the address the request goes to.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/update/" & linkId & "/?attempts=" & Uri.EscapeDataString(If(attempts, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent addAttemptToPublicLinkDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent addAttemptToPublicLinkDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' Only two strings and the optional flag are captured, the smallest argument set in this
    ''' class.
    ''' </summary>
    Public Sub addAttemptToPublicLink_async(ByVal linkId As String, ByVal attempts As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addAttemptToPublicLink(linkId, attempts, largeRequest), Sub() RaiseEvent addAttemptToPublicLinkDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by sendPublicLinkByMail with the parsed basicResponse, or with Nothing.
   ''' </summary>
   Public Event sendPublicLinkByMailDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Recipient lists are comma-joined strings. The query key CcoMailsSeparatedByComma keeps its
   ''' capital C exactly as written.
   ''' </summary>
   Public Function sendPublicLinkByMail(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' In the recipient lists each "@" is sent as %40 and each comma as %2C, so separators reach
       ' the service intact once the query is decoded. linkId, in contrast, sits unencoded in the
       ' path under publicLink/send/.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/send/" & linkId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&toMailsSeparatedByComma=" & Uri.EscapeDataString(If(toMailsSeparatedByComma, "")) & "&CcoMailsSeparatedByComma=" & Uri.EscapeDataString(If(CcoMailsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent sendPublicLinkByMailDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent sendPublicLinkByMailDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The thread-started twin takes the same seven parameters as sendPublicLinkByMail, in the same
    ''' order.
    ''' </summary>
    Public Sub sendPublicLinkByMail_async(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() sendPublicLinkByMail(linkId, token, deviceID, toMailsSeparatedByComma, CcoMailsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent sendPublicLinkByMailDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by addMailSentEntry, which takes the same arguments as sendPublicLinkByMail.
   ''' </summary>
   Public Event addMailSentEntryDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Sends the same parameters and query keys as sendPublicLinkByMail. Only the path differs:
   ''' addMailSentEntry/send/{linkId}/ instead of publicLink/send/{linkId}/.
   ''' </summary>
   Public Function addMailSentEntry(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/addMailSentEntry/send/" & linkId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&toMailsSeparatedByComma=" & Uri.EscapeDataString(If(toMailsSeparatedByComma, "")) & "&CcoMailsSeparatedByComma=" & Uri.EscapeDataString(If(CcoMailsSeparatedByComma, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent addMailSentEntryDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent addMailSentEntryDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' Because the signature matches sendPublicLinkByMail_async, a call pointed at the wrong one of
    ''' the two still compiles.
    ''' </summary>
    Public Sub addMailSentEntry_async(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addMailSentEntry(linkId, token, deviceID, toMailsSeparatedByComma, CcoMailsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent addMailSentEntryDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by renameSingleFile with a basicResponse, or with Nothing for an empty reply.
   ''' </summary>
   Public Event renameSingleFileDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' newFileName is added to the query percent-encoded, so a name containing "&amp;", "#" or "+"
   ''' reaches the service unchanged.
   ''' </summary>
   Public Function renameSingleFile(ByVal fileId As String, ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal newFileName As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' fileId goes into the path under rename/, and newFileName follows locale in the query.
       ' Example: newFileName "a b.txt" is sent as newFileName=a%20b.txt.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/rename/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&newFileName=" & Uri.EscapeDataString(If(newFileName, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent renameSingleFileDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent renameSingleFileDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The parameter order is fileId, token, deviceID, locale, newFileName, companyId, so
    ''' newFileName sits between two other strings.
    ''' </summary>
    Public Sub renameSingleFile_async(ByVal fileId As String, ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal newFileName As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() renameSingleFile(fileId, token, deviceID, locale, newFileName, companyId, largeRequest), Sub() RaiseEvent renameSingleFileDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with metadataListResponse. renameMultipleFile, encryptFiles, decryptFiles and tagFiles
   ''' return this type.
   ''' </summary>
   Public Event renameMultipleFileDidFinish(ByVal value As metadataListResponse)
   ''' <summary>
   ''' renameRulesJSON is JSON text carried in the query, and the body stays empty. Percent-encoding
   ''' keeps its braces, quotes and colons intact.
   ''' </summary>
   Public Function renameMultipleFile(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal renameRulesJSON As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As metadataListResponse
       ' Example: a rules string {"a":1} is sent as %7B%22a%22%3A1%7D, and the comma-joined ids
       ' are encoded the same way.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/renameMultiple/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&renameRulesJSON=" & Uri.EscapeDataString(If(renameRulesJSON, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent renameMultipleFileDidFinish(Nothing)
           Return New metadataListResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
       RaiseEvent renameMultipleFileDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The thread-started twin passes locale before fileIdsSeparatedByComma, the same order as the
    ''' function, which differs from removeFile's order.
    ''' </summary>
    Public Sub renameMultipleFile_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal renameRulesJSON As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() renameMultipleFile(token, deviceID, locale, fileIdsSeparatedByComma, renameRulesJSON, companyId, largeRequest), Sub() RaiseEvent renameMultipleFileDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by encryptFiles with a metadataListResponse, or with Nothing.
   ''' </summary>
   Public Event encryptFilesDidFinish(ByVal value As metadataListResponse)
   ''' <summary>
   ''' deleteOriginal and encryptAsHtml are strings, not Booleans, and are sent exactly as given, so
   ''' the caller chooses their spelling.
   ''' </summary>
   Public Function encryptFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, ByVal deleteOriginal As String, ByVal encryptAsHtml As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As metadataListResponse
       ' The password travels percent-encoded in the query string, alongside the comma-joined file
       ' ids. The body is empty.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/encryptFiles/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&password=" & Uri.EscapeDataString(If(password, "")) & "&deleteOriginal=" & Uri.EscapeDataString(If(deleteOriginal, "")) & "&encryptAsHtml=" & Uri.EscapeDataString(If(encryptAsHtml, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent encryptFilesDidFinish(Nothing)
           Return New metadataListResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
       RaiseEvent encryptFilesDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' Takes eight strings plus largeRequest. Swapping deleteOriginal and encryptAsHtml compiles
    ''' and sends each value under the other's key.
    ''' </summary>
    Public Sub encryptFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, ByVal deleteOriginal As String, ByVal encryptAsHtml As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() encryptFiles(token, deviceID, locale, fileIdsSeparatedByComma, password, deleteOriginal, encryptAsHtml, companyId, largeRequest), Sub() RaiseEvent encryptFilesDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by decryptFiles with a metadataListResponse, or with Nothing.
   ''' </summary>
   Public Event decryptFilesDidFinish(ByVal value As metadataListResponse)
   ''' <summary>
   ''' Sends the same query as encryptFiles minus deleteOriginal and encryptAsHtml: token, deviceID,
   ''' locale, ids, password and companyId.
   ''' </summary>
   Public Function decryptFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As metadataListResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/decryptFiles/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&password=" & Uri.EscapeDataString(If(password, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent decryptFilesDidFinish(Nothing)
           Return New metadataListResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
       RaiseEvent decryptFilesDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' The order matches decryptFiles, with password fifth and companyId sixth.
    ''' </summary>
    Public Sub decryptFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() decryptFiles(token, deviceID, locale, fileIdsSeparatedByComma, password, companyId, largeRequest), Sub() RaiseEvent decryptFilesDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by tagFiles with a metadataListResponse, or with Nothing.
   ''' </summary>
   Public Event tagFilesDidFinish(ByVal value As metadataListResponse)
   ''' <summary>
   ''' Returns metadataListResponse, while untagMultipleFiles returns basicResponse, although both
   ''' send identical query keys.
   ''' </summary>
   Public Function tagFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As metadataListResponse
       ' Example: tagsSeparatedByComma "red,blue" is sent as red%2Cblue, next to the comma-joined
       ' ids.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/tagFiles/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&tagsSeparatedByComma=" & Uri.EscapeDataString(If(tagsSeparatedByComma, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent tagFilesDidFinish(Nothing)
           Return New metadataListResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
       RaiseEvent tagFilesDidFinish(result)
       Return result
   End Function
    Public Sub tagFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() tagFiles(token, deviceID, locale, fileIdsSeparatedByComma, tagsSeparatedByComma, companyId, largeRequest), Sub() RaiseEvent tagFilesDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by untagMultipleFiles with a basicResponse, unlike tagFilesDidFinish, which carries a
   ''' metadataListResponse.
   ''' </summary>
   Public Event untagMultipleFilesDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Sends the same six query values as tagFiles, to the path untagMultipleFiles/.
   ''' </summary>
   Public Function untagMultipleFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/untagMultipleFiles/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&tagsSeparatedByComma=" & Uri.EscapeDataString(If(tagsSeparatedByComma, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent untagMultipleFilesDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent untagMultipleFilesDidFinish(result)
       Return result
   End Function
    Public Sub untagMultipleFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() untagMultipleFiles(token, deviceID, locale, fileIdsSeparatedByComma, tagsSeparatedByComma, companyId, largeRequest), Sub() RaiseEvent untagMultipleFilesDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by removeAllTagsFromMultipleFiles with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event removeAllTagsFromMultipleFilesDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Sends no tag list, only the comma-joined file ids together with the credentials, locale and
   ''' companyId.
   ''' </summary>
   Public Function removeAllTagsFromMultipleFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/removeAllTagsFromMultipleFiles/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent removeAllTagsFromMultipleFilesDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent removeAllTagsFromMultipleFilesDidFinish(result)
       Return result
   End Function
    Public Sub removeAllTagsFromMultipleFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeAllTagsFromMultipleFiles(token, deviceID, locale, fileIdsSeparatedByComma, companyId, largeRequest), Sub() RaiseEvent removeAllTagsFromMultipleFilesDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by changeFileOwner with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event changeFileOwnerDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' newOwnerId is a single string sent as given; the ids to move are comma-joined in
   ''' fileIdsSeparatedByComma.
   ''' </summary>
   Public Function changeFileOwner(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal newOwnerId As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/changeFileOwner/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceID=" & Uri.EscapeDataString(If(deviceID, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&fileIdsSeparatedByComma=" & Uri.EscapeDataString(If(fileIdsSeparatedByComma, "")) & "&newOwnerId=" & Uri.EscapeDataString(If(newOwnerId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent changeFileOwnerDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent changeFileOwnerDidFinish(result)
       Return result
   End Function
    Public Sub changeFileOwner_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal newOwnerId As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() changeFileOwner(token, deviceID, locale, fileIdsSeparatedByComma, newOwnerId, companyId, largeRequest), Sub() RaiseEvent changeFileOwnerDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with fileNotificationResponse, a single-item type, unlike the list type used by the
   ''' user and company queries.
   ''' </summary>
   Public Event getNotificationsForFileDidFinish(ByVal value As fileNotificationResponse)
   ''' <summary>
   ''' Issues a GET with two raw path segments, fileId then userMail. userMail is not encoded, so a
   ''' mail value keeps its "@" and any "+" exactly as written in the path.
   ''' </summary>
   Public Function getNotificationsForFile(ByVal fileId As String, ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As fileNotificationResponse
       ' Example: fileId "9" and userMail "u" give
       ' fileNotifications/9/u/?token=...&deviceId=...&fromCompanyId=...&locale=....
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/fileNotifications/" & fileId & "/" & userMail & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent getNotificationsForFileDidFinish(Nothing)
           Return New fileNotificationResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(fileNotificationResponse), dictionary)
       RaiseEvent getNotificationsForFileDidFinish(result)
       Return result
   End Function
    Public Sub getNotificationsForFile_async(ByVal fileId As String, ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getNotificationsForFile(fileId, userMail, token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent getNotificationsForFileDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with fileNotificationListResponse, the same type getNotificationsForCompany uses.
   ''' </summary>
   Public Event getNotificationsForUserDidFinish(ByVal value As fileNotificationListResponse)
   ''' <summary>
   ''' numberOfResults and offset are strings passed through with no range check, so values such as
   ''' "-1" or "" reach the service unchanged, only percent-encoded.
   ''' </summary>
   Public Function getNotificationsForUser(ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As fileNotificationListResponse
       ' userMail is the only path segment, placed unencoded under userFileNotifications/. Paging
       ' values follow fromCompanyId in the query.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/userFileNotifications/" & userMail & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent getNotificationsForUserDidFinish(Nothing)
           Return New fileNotificationListResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(fileNotificationListResponse), dictionary)
       RaiseEvent getNotificationsForUserDidFinish(result)
       Return result
   End Function
    Public Sub getNotificationsForUser_async(ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getNotificationsForUser(userMail, token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getNotificationsForUserDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by getNotificationsForCompany with a list response, or with Nothing for an empty
   ''' reply.
   ''' </summary>
   Public Event getNotificationsForCompanyDidFinish(ByVal value As fileNotificationListResponse)
   ''' <summary>
   ''' Has no path segment: the company comes from fromCompanyId in the query, together with the
   ''' same paging strings as getNotificationsForUser.
   ''' </summary>
   Public Function getNotificationsForCompany(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As fileNotificationListResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/companyFileNotifications/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent getNotificationsForCompanyDidFinish(Nothing)
           Return New fileNotificationListResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(fileNotificationListResponse), dictionary)
       RaiseEvent getNotificationsForCompanyDidFinish(result)
       Return result
   End Function
    Public Sub getNotificationsForCompany_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getNotificationsForCompany(token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getNotificationsForCompanyDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by setNotificationForFile with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event setNotificationForFileDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' The comma-joined ids go unencoded into the path, so ids "4,7" and user "u" give
   ''' setNotificationForFile/4,7/u/add/?..., whereas calls that put ids in the query send 4%2C7.
   ''' </summary>
   Public Function setNotificationForFile(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal notificationDateInUTC As String, ByVal message As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' notificationDateInUTC and message are percent-encoded in the query, and no date format
       ' check happens here.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/setNotificationForFile/" & fileIdsSeparatedByComma & "/" & userMail & "/add/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&notificationDateInUTC=" & Uri.EscapeDataString(If(notificationDateInUTC, "")) & "&message=" & Uri.EscapeDataString(If(message, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent setNotificationForFileDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent setNotificationForFileDidFinish(result)
       Return result
   End Function
    Public Sub setNotificationForFile_async(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, ByVal notificationDateInUTC As String, ByVal message As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() setNotificationForFile(fileIdsSeparatedByComma, userMail, token, deviceId, fromCompanyId, locale, notificationDateInUTC, message, largeRequest), Sub() RaiseEvent setNotificationForFileDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by removeNotificationForFile with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event removeNotificationForFileDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Uses the same path layout as setNotificationForFile, ids then userMail, but under
   ''' removeNotificationForFile/ and ending in /remove/. No date or message is sent.
   ''' </summary>
   Public Function removeNotificationForFile(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/removeNotificationForFile/" & fileIdsSeparatedByComma & "/" & userMail & "/remove/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent removeNotificationForFileDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent removeNotificationForFileDidFinish(result)
       Return result
   End Function
    Public Sub removeNotificationForFile_async(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeNotificationForFile(fileIdsSeparatedByComma, userMail, token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent removeNotificationForFileDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with libraryItemsResponse, which only getLibraryItems produces.
   ''' </summary>
   Public Event getLibraryItemsDidFinish(ByVal value As libraryItemsResponse)
   ''' <summary>
   ''' Issues a GET that sends only token, deviceId, fromCompanyId and locale, with no path segment
   ''' beyond libraryItems/.
   ''' </summary>
   Public Function getLibraryItems(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As libraryItemsResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent getLibraryItemsDidFinish(Nothing)
           Return New libraryItemsResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(libraryItemsResponse), dictionary)
       RaiseEvent getLibraryItemsDidFinish(result)
       Return result
   End Function
    Public Sub getLibraryItems_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getLibraryItems(token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent getLibraryItemsDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by removeLibraryItem with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event removeLibraryItemDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' libraryItemId goes unencoded into the path under libraryItems/remove/, and the POST body is
   ''' empty.
   ''' </summary>
   Public Function removeLibraryItem(ByVal libraryItemId As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/remove/" & libraryItemId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent removeLibraryItemDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent removeLibraryItemDidFinish(result)
       Return result
   End Function
    Public Sub removeLibraryItem_async(ByVal libraryItemId As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeLibraryItem(libraryItemId, token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent removeLibraryItemDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by addLibraryItem with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event addLibraryItemDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Sends postStream as the request body, in the slot where most calls pass "". addLibraryItem,
   ''' addLibraryItemRow, editLibraryItemRow and searchLibraryItemRow are the four calls that send a
   ''' body.
   ''' </summary>
   Public Function addLibraryItem(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal name As String, ByVal singularName As String, ByVal iconId As String, ByVal locale As String, ByVal hideDefaultList As String, ByVal editingLibraryId As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' postStream is passed through without If(x, ""), so a Nothing body reaches
       ' callRESTfunction as Nothing. hideDefaultList and editingLibraryId are strings sent as
       ' given in the query.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/add/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&singularName=" & Uri.EscapeDataString(If(singularName, "")) & "&iconId=" & Uri.EscapeDataString(If(iconId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&hideDefaultList=" & Uri.EscapeDataString(If(hideDefaultList, "")) & "&editingLibraryId=" & Uri.EscapeDataString(If(editingLibraryId, "")) & "", "POST", postStream, Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent addLibraryItemDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent addLibraryItemDidFinish(result)
       Return result
   End Function
    ''' <summary>
    ''' Takes eleven parameters, with postStream last before largeRequest. All but largeRequest are
    ''' strings, so the order must be kept by hand.
    ''' </summary>
    Public Sub addLibraryItem_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal name As String, ByVal singularName As String, ByVal iconId As String, ByVal locale As String, ByVal hideDefaultList As String, ByVal editingLibraryId As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addLibraryItem(token, deviceId, fromCompanyId, name, singularName, iconId, locale, hideDefaultList, editingLibraryId, postStream, largeRequest), Sub() RaiseEvent addLibraryItemDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by addLibraryItemRow with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event addLibraryItemRowDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' The library item id goes in the query under the key libreryItemId, while getLibraryItemRows
   ''' puts it in the path.
   ''' </summary>
   Public Function addLibraryItemRow(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' The row content travels in postStream as the POST body, and the query carries only the
       ' identifiers and locale.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/addRow/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&libreryItemId=" & Uri.EscapeDataString(If(libreryItemId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", postStream, Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent addLibraryItemRowDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent addLibraryItemRowDidFinish(result)
       Return result
   End Function
    Public Sub addLibraryItemRow_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addLibraryItemRow(token, deviceId, fromCompanyId, libreryItemId, locale, postStream, largeRequest), Sub() RaiseEvent addLibraryItemRowDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by editLibraryItemRow with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event editLibraryItemRowDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Identifies the row by libreryItemId and rowId, both in the query, and sends the new content
   ''' in postStream as the body.
   ''' </summary>
   Public Function editLibraryItemRow(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal rowId As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/editRow/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&libreryItemId=" & Uri.EscapeDataString(If(libreryItemId, "")) & "&rowId=" & Uri.EscapeDataString(If(rowId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", postStream, Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent editLibraryItemRowDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent editLibraryItemRowDidFinish(result)
       Return result
   End Function
    Public Sub editLibraryItemRow_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal rowId As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() editLibraryItemRow(token, deviceId, fromCompanyId, libreryItemId, rowId, locale, postStream, largeRequest), Sub() RaiseEvent editLibraryItemRowDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by removeLibraryItemRow with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event removeLibraryItemRowDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Takes the same identifiers as editLibraryItemRow but sends an empty body instead of
   ''' postStream.
   ''' </summary>
   Public Function removeLibraryItemRow(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal rowId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/removeRow/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&libreryItemId=" & Uri.EscapeDataString(If(libreryItemId, "")) & "&rowId=" & Uri.EscapeDataString(If(rowId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent removeLibraryItemRowDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent removeLibraryItemRowDidFinish(result)
       Return result
   End Function
    Public Sub removeLibraryItemRow_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal rowId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeLibraryItemRow(token, deviceId, fromCompanyId, libreryItemId, rowId, locale, largeRequest), Sub() RaiseEvent removeLibraryItemRowDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with libraryItemRowsResponse, which searchLibraryItemRow also uses.
   ''' </summary>
   Public Event getLibraryItemRowsDidFinish(ByVal value As libraryItemRowsResponse)
   ''' <summary>
   ''' Issues a GET with libraryItemId as a raw path segment under libraryItems/getRows/. numrows
   ''' and offset are strings sent as given.
   ''' </summary>
   Public Function getLibraryItemRows(ByVal libraryItemId As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal numrows As String, ByVal offset As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As libraryItemRowsResponse
       ' Example: libraryItemId "L2", numrows "25" and offset "0" give
       ' getRows/L2/?token=...&deviceId=...&fromCompanyId=...&numrows=25&offset=0&locale=....
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/getRows/" & libraryItemId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&numrows=" & Uri.EscapeDataString(If(numrows, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent getLibraryItemRowsDidFinish(Nothing)
           Return New libraryItemRowsResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(libraryItemRowsResponse), dictionary)
       RaiseEvent getLibraryItemRowsDidFinish(result)
       Return result
   End Function
    Public Sub getLibraryItemRows_async(ByVal libraryItemId As String, ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal numrows As String, ByVal offset As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getLibraryItemRows(libraryItemId, token, deviceId, fromCompanyId, numrows, offset, locale, largeRequest), Sub() RaiseEvent getLibraryItemRowsDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by searchLibraryItemRow with a libraryItemRowsResponse, or with Nothing.
   ''' </summary>
   Public Event searchLibraryItemRowDidFinish(ByVal value As libraryItemRowsResponse)
   ''' <summary>
   ''' A POST that carries the search content in postStream as the body and the paging strings
   ''' numrows and offset in the query.
   ''' </summary>
   Public Function searchLibraryItemRow(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal numrows As String, ByVal offset As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False) As libraryItemRowsResponse
       ' Takes the library item id as libreryItemId in the query, unlike getLibraryItemRows, which
       ' takes it in the path, although both return the same response type.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/search/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fromCompanyId=" & Uri.EscapeDataString(If(fromCompanyId, "")) & "&libreryItemId=" & Uri.EscapeDataString(If(libreryItemId, "")) & "&numrows=" & Uri.EscapeDataString(If(numrows, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", postStream, Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent searchLibraryItemRowDidFinish(Nothing)
           Return New libraryItemRowsResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(libraryItemRowsResponse), dictionary)
       RaiseEvent searchLibraryItemRowDidFinish(result)
       Return result
   End Function
    Public Sub searchLibraryItemRow_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal numrows As String, ByVal offset As String, ByVal locale As String, ByVal postStream As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() searchLibraryItemRow(token, deviceId, fromCompanyId, libreryItemId, numrows, offset, locale, postStream, largeRequest), Sub() RaiseEvent searchLibraryItemRowDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Raised by addFileToLibraryItemRow with a basicResponse, or with Nothing.
   ''' </summary>
   Public Event addFileToLibraryItemRowDidFinish(ByVal value As basicResponse)
   ''' <summary>
   ''' Three identifiers come first because they form the path: fromCompanyId, libreryItemId and
   ''' rowId, in that order.
   ''' </summary>
   Public Function addFileToLibraryItemRow(ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal rowId As String, ByVal token As String, ByVal deviceId As String, ByVal fileId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
       ' Example: "c9", "L2" and "r5" give
       ' addFileToRow/c9/L2/r5/?token=...&deviceId=...&fileId=...&locale=..., with the path parts
       ' unencoded and fileId percent-encoded in the query.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/libraryItems/addFileToRow/" & fromCompanyId & "/" & libreryItemId & "/" & rowId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&fileId=" & Uri.EscapeDataString(If(fileId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent addFileToLibraryItemRowDidFinish(Nothing)
           Return New basicResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(basicResponse), dictionary)
       RaiseEvent addFileToLibraryItemRowDidFinish(result)
       Return result
   End Function
    Public Sub addFileToLibraryItemRow_async(ByVal fromCompanyId As String, ByVal libreryItemId As String, ByVal rowId As String, ByVal token As String, ByVal deviceId As String, ByVal fileId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addFileToLibraryItemRow(fromCompanyId, libreryItemId, rowId, token, deviceId, fileId, locale, largeRequest), Sub() RaiseEvent addFileToLibraryItemRowDidFinish(Nothing)))
    thread.Start()
    End Sub
   ''' <summary>
   ''' Typed with fullPreviewResponse, which only getFullPreview produces.
   ''' </summary>
   Public Event getFullPreviewDidFinish(ByVal value As fullPreviewResponse)
   ''' <summary>
   ''' Issues a GET with fileId in the path under fullPreview/. offset and numberOfPages are strings
   ''' sent as given, so the caller chooses which pages to request.
   ''' </summary>
   Public Function getFullPreview(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, ByVal offset As String, ByVal numberOfPages As String, Optional ByVal largeRequest As Boolean = False) As fullPreviewResponse
       ' Example: offset "0" and numberOfPages "5" are sent as offset=0&numberOfPages=5 after
       ' companyId in the query.
       Dim temp As String = http.callRESTfunction(http.baseURL & "fileActions/fullPreview/" & fileId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&numberOfPages=" & Uri.EscapeDataString(If(numberOfPages, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
       If temp = "" Then
           RaiseEvent getFullPreviewDidFinish(Nothing)
           Return New fullPreviewResponse
       End If
       Dim ser As New JavaScriptSerializer With {.MaxJsonLength = 2147483644}
       Dim dictionary As Dictionary(Of String, Object) = ser.DeserializeObject(temp)
       Dim result = http.deserializeDictionary(GetType(fullPreviewResponse), dictionary)
       RaiseEvent getFullPreviewDidFinish(result)
       Return result
   End Function
    Public Sub getFullPreview_async(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, ByVal offset As String, ByVal numberOfPages As String, Optional ByVal largeRequest As Boolean = False)
    ' As with every thread-started call here, the captured arguments go straight to
    ' getFullPreview. The second delegate raises getFullPreviewDidFinish with Nothing, the same
    ' value handlers see for an empty reply.
    Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getFullPreview(fileId, token, deviceId, locale, companyId, offset, numberOfPages, largeRequest), Sub() RaiseEvent getFullPreviewDidFinish(Nothing)))
    thread.Start()
    End Sub
End Class
End Namespace
