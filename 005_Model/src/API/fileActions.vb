' Wraps the server's fileActions REST endpoints as blocking calls plus thread-based background
' calls. Each blocking method builds a URL from http.baseURL, a route and query values escaped by
' encodeParam, and sends it through http.callRESTfunction. It parses the JSON reply with
' JavaScriptSerializer and maps the dictionary to a typed response with
' http.deserializeDictionary. It then raises its matching DidFinish event and returns the same
' object. Each _async twin starts a new thread that runs the blocking method inside
' http.runAsyncCall, so its result reaches callers only through that event. The class keeps no
' fields, so calls share nothing but the event subscriptions of the instance.
Imports Model.ModelAdapter
Imports System.Web.Script.Serialization
Imports System.Threading

Namespace API
''' <summary>
''' Everything except encodeParam is an instance member, so handlers must be attached to the same
''' instance whose methods are called. Concurrent calls of one operation on one instance all report
''' through a single event, and nothing in the event value says which call a result belongs to.
''' </summary>
Public Class fileActions
    ''' <summary>
    ''' Turns one query value into its escaped form. Nothing is treated as the empty string, so a
    ''' missing value is still sent, as an empty parameter such as '&amp;companyId=', rather than
    ''' dropped from the URL.
    ''' </summary>
    Private Shared Function encodeParam(ByVal value As String) As String
        ' Uri.EscapeDataString escapes reserved characters as well as spaces. For example 'a b&c'
        ' becomes 'a%20b%26c' and the list '5,6' becomes '5%2C6', so a value cannot split into
        ' extra query parameters or break the '&' separators.
        Return Uri.EscapeDataString(If(value, ""))
    End Function

    ''' <summary>
    ''' Raised by removeFile only after the HTTP call returns. It carries Nothing for an empty reply
    ''' and the parsed response otherwise. If the request or the parsing throws, removeFile itself
    ''' does not raise it.
    ''' </summary>
    Event removeFileDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Blocking call that posts the file id list to fileActions/removeFile/ and returns the parsed
    ''' basicResponse. It runs on the caller's thread and raises removeFileDidFinish on that same
    ''' thread before returning, so handlers finish before the caller sees the result.
    ''' </summary>
    Public Function removeFile(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                               ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' With token 'ab c', deviceID 'd1', ids '5,6', locale 'it' and companyId Nothing, the URL
        ' is http.baseURL followed by
        ' 'fileActions/removeFile/?token=ab%20c&deviceID=d1&fileIdsSeparatedByComma=5%2C6&locale=it&companyId='.
        ' No separator is added between baseURL and the route here. The closing empty literal adds
        ' nothing to the URL; because the chain ends in it, a parameter line can be added or
        ' removed without touching it. The remaining arguments are an empty body, Nothing, True, 0
        ' and largeRequest, passed through unchanged.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/removeFile/" & "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' In VB, comparing a String with "" is also True when the String is Nothing, so both a
        ' null and an empty reply take this branch.
        If response = "" Then
            ' Subscribers receive Nothing here, while the direct caller receives an empty object.
            ' A handler must therefore test for Nothing, but a caller using the return value must
            ' test the object's fields.
            RaiseEvent removeFileDidFinish(Nothing)
            ' Returns a fresh instance rather than Nothing, so callers of the blocking method can
            ' read its members without a null check.
            Return New Model.basicResponse
        End If

        ' DeserializeObject yields a Dictionary(Of String, Object) only for a top-level JSON
        ' object. A top-level array or scalar fails the conversion to Dictionary, and malformed
        ' JSON throws. In both cases this happens before the event is raised. MaxJsonLength is set
        ' far above the serializer's default limit so that long replies are not rejected for size.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        ' Maps the dictionary onto a basicResponse. The same helper serves every method here, each
        ' with its own target type passed through GetType.
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        ' The handler receives the same object reference that is returned next, so a handler that
        ' changes its fields changes what the caller gets.
        RaiseEvent removeFileDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    ''' <summary>
    ''' Arguments are captured by the lambdas as this Sub's own ByVal copies, so changing the
    ''' caller's variables after the call does not alter the request. The second lambda is handed to
    ''' http.runAsyncCall as the Nothing-raising fallback.
    ''' </summary>
    Public Sub removeFile_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                                ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
        ' Each call creates a new thread. IsBackground is left False, so it is a foreground thread
        ' and the process does not exit until the request returns. The result is delivered only
        ' through removeFileDidFinish, which is raised on this worker thread. Handlers that touch
        ' UI controls must marshal back to the UI thread themselves. An exception from the
        ' request or the parsing is caught by http.runAsyncCall, which raises the event with
        ' Nothing.
        Dim removeFileThread As New Thread(Sub() http.runAsyncCall(Sub() removeFile(token, deviceID, fileIdsSeparatedByComma, locale, companyId, largeRequest), Sub() RaiseEvent removeFileDidFinish(Nothing)))
        ' Returns as soon as the thread is started. No reference to the thread is kept, so the
        ' work cannot be joined or cancelled from here.
        removeFileThread.Start()
    End Sub

    ''' <summary>
    ''' Same contract as removeFileDidFinish, but raised only by removeFileDefinitive. Code that
    ''' listens for one does not hear the other.
    ''' </summary>
    Event removeFileDefinitiveDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Same parameters and request shape as removeFile, sent to fileActions/removeFileDefinitive/.
    ''' Only the route and the event differ, so when editing one of the two, the other has to be
    ''' changed separately.
    ''' </summary>
    Public Function removeFileDefinitive(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                               ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Only the route segment differs from removeFile's URL. A list '5,6' is still sent as
        ' 'fileIdsSeparatedByComma=5%2C6'.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/removeFileDefinitive/" & "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' A null reply and an empty reply both land here. Handlers see Nothing, while the caller
        ' gets an empty basicResponse.
        If response = "" Then
            RaiseEvent removeFileDefinitiveDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' A parse failure throws from this line, and removeFileDefinitiveDidFinish is then skipped
        ' on the blocking path.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        ' Raised on the calling thread, before the return.
        RaiseEvent removeFileDefinitiveDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub removeFileDefinitive_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                                ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
        ' The local is named removeFileThread, as in removeFile_async, but it runs
        ' removeFileDefinitive. Its fallback lambda raises removeFileDefinitiveDidFinish, not
        ' removeFileDidFinish.
        Dim removeFileThread As New Thread(Sub() http.runAsyncCall(Sub() removeFileDefinitive(token, deviceID, fileIdsSeparatedByComma, locale, companyId, largeRequest), Sub() RaiseEvent removeFileDefinitiveDidFinish(Nothing)))
        removeFileThread.Start()
    End Sub

    ''' <summary>
    ''' Carries the parsed basicResponse of restoreFile, or Nothing for an empty reply.
    ''' </summary>
    Event restoreFileDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Unlike the two remove calls, restoreFile sends no companyId. The id list goes out as one
    ''' escaped query value, so '7,8,9' travels as '7%2C8%2C9'.
    ''' </summary>
    Public Function restoreFile(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                           ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Posts to fileActions/restoreFile/ with four query parameters and an empty body.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/restoreFile/" & "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty or null reply skips parsing entirely.
        If response = "" Then
            RaiseEvent restoreFileDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' DeserializeObject throws on malformed JSON, so an error body that is not JSON surfaces
        ' as an exception, not as an event.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent restoreFileDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub restoreFile_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                            ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' Each call starts its own thread, so two quick calls can finish in either order and raise
        ' restoreFileDidFinish in that order.
        Dim restoreFileThread As New Thread(Sub() http.runAsyncCall(Sub() restoreFile(token, deviceID, fileIdsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent restoreFileDidFinish(Nothing)))
        restoreFileThread.Start()
    End Sub


    ''' <summary>
    ''' The value type here is versionsMetadataListResponse, unlike the basicResponse of the calls
    ''' above.
    ''' </summary>
    Event restoreVersionOfDocumentDidFinish(value As Model.versionsMetadataListResponse)
    ''' <summary>
    ''' Issued as a GET with fileId in the path, and returns a versionsMetadataListResponse.
    ''' Parameter order starts with fileId, before token.
    ''' </summary>
    Public Function restoreVersionOfDocument(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As Model.versionsMetadataListResponse
        ' fileId goes into the path as given, not through encodeParam. For fileId '42' the URL is
        ' http.baseURL followed by 'fileActions/restoreVersionOfDocument/42/?token=...'. The query
        ' key here is spelled deviceId, while the calls above send deviceID, and each call keeps
        ' its own spelling.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/restoreVersionOfDocument/" & fileId & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)
        ' An empty or null reply yields an empty versionsMetadataListResponse for the caller and
        ' Nothing for handlers.
        If response = "" Then
            RaiseEvent restoreVersionOfDocumentDidFinish(Nothing)
            Return New Model.versionsMetadataListResponse
        End If
        ' Same parsing path as the calls above, with the same length limit.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        ' The target type passed to deserializeDictionary must match the declared variable type,
        ' or the result cannot be assigned to it.
        Dim filesResponse As Model.versionsMetadataListResponse = http.deserializeDictionary(GetType(Model.versionsMetadataListResponse), responseDictionary)

        ' Raised with the same reference that is returned.
        RaiseEvent restoreVersionOfDocumentDidFinish(filesResponse)
        Return filesResponse
    End Function
    ''' <summary>
    ''' The lambda keeps fileId first, matching the blocking method's signature.
    ''' </summary>
    Public Sub restoreVersionOfDocument_async(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
        Dim restoreVersionOfDocumentThread As New Thread(Sub() http.runAsyncCall(Sub() restoreVersionOfDocument(fileId, token, deviceId, locale, companyId, largeRequest), Sub() RaiseEvent restoreVersionOfDocumentDidFinish(Nothing)))
        restoreVersionOfDocumentThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by removePublicLinks with its basicResponse, or with Nothing.
    ''' </summary>
    Event removePublicLinksDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Although named removePublicLinks, it posts to fileActions/removeLinks/, and its list goes
    ''' under linkIdsSeparatedByComma rather than a file id key.
    ''' </summary>
    Public Function removePublicLinks(ByVal token As String, ByVal deviceID As String, ByVal linkIdsSeparatedByComma As String, _
                       ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' The link id list is escaped as one value; 'a,b' becomes 'linkIdsSeparatedByComma=a%2Cb'.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/removeLinks/" & "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&linkIdsSeparatedByComma=" & encodeParam(linkIdsSeparatedByComma) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch, as in the calls above.
        If response = "" Then
            RaiseEvent removePublicLinksDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Parsing happens only for a non-empty reply.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent removePublicLinksDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub removePublicLinks_async(ByVal token As String, ByVal deviceID As String, ByVal linkIdsSeparatedByComma As String, _
        ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' Captures the four strings and largeRequest for the worker thread.
        Dim removePublicLinksThread As New Thread(Sub() http.runAsyncCall(Sub() removePublicLinks(token, deviceID, linkIdsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent removePublicLinksDidFinish(Nothing)))
        removePublicLinksThread.Start()
    End Sub

    ''' <summary>
    ''' Carries a publicLinkResponse, whose type lives under Model.API rather than Model.
    ''' </summary>
    Event addPublicLinkDidFinish(value As Model.API.publicLinkResponse)
    ''' <summary>
    ''' Posts every link setting as a query value. password, message and expiryDateInUTC are escaped
    ''' like the rest and not validated here, so the date string is sent in whatever format the
    ''' caller produced.
    ''' </summary>
    Public Function addPublicLink(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                                  ByVal password As String, ByVal expiryDateInUTC As String, ByVal message As String, _
                                  ByVal fromUserId As String, ByVal fromCompanyId As String, _
                                  ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As Model.API.publicLinkResponse
        ' getPublicLink uses the same fileActions/publicLink/ route, but as a GET with a linkId
        ' segment after it. This call is a POST with no path segment. Nine escaped query values
        ' follow the route.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/" & "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&password=" & encodeParam(password) & _
                                                  "&expiryDateInUTC=" & encodeParam(expiryDateInUTC) & _
                                                  "&message=" & encodeParam(message) & _
                                                  "&fromUserId=" & encodeParam(fromUserId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty publicLinkResponse to the caller.
        If response = "" Then
            RaiseEvent addPublicLinkDidFinish(Nothing)
            Return New Model.API.publicLinkResponse
        End If
        ' Parsed like the others, then mapped to publicLinkResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim publicLinkResponse As Model.API.publicLinkResponse = http.deserializeDictionary(GetType(Model.API.publicLinkResponse), responseDictionary)

        ' The local shares its name with the type publicLinkResponse. The full type name is
        ' therefore written out in its declaration.
        RaiseEvent addPublicLinkDidFinish(publicLinkResponse)
        Return publicLinkResponse
    End Function
    Public Sub addPublicLink_async(ByVal token As String, ByVal deviceID As String, ByVal fileIdsSeparatedByComma As String, _
                                   ByVal password As String, ByVal expiryDateInUTC As String, ByVal message As String, _
                                   ByVal fromUserId As String, ByVal fromCompanyId As String, _
                                   ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' The lambda repeats the nine string arguments in signature order. Because all of them are
        ' Strings, swapping two of them, such as message and password, would still compile.
        Dim addPublicLinkThread As New Thread(Sub() http.runAsyncCall(Sub() addPublicLink(token, deviceID, fileIdsSeparatedByComma, password, expiryDateInUTC, message, fromUserId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent addPublicLinkDidFinish(Nothing)))
        addPublicLinkThread.Start()
    End Sub


    ''' <summary>
    ''' Carries the end-user view of a link, as publicLinkForEndUserResponse.
    ''' </summary>
    Event getPublicLinkDidFinish(value As Model.API.publicLinkForEndUserResponse)
    ''' <summary>
    ''' Sends no token or deviceID, only the link id, password, jsoninfo and recipientMail. jsoninfo
    ''' is an arbitrary string escaped as a single value.
    ''' </summary>
    Public Function getPublicLink(ByVal linkId As String, ByVal password As String, ByVal jsoninfo As String, ByVal recipientMail As String, Optional ByVal largeRequest As Boolean = False) As Model.API.publicLinkForEndUserResponse
        ' linkId goes unescaped into the path, so linkId 'L1' gives
        ' 'fileActions/publicLink/L1/?password=...'. The query string starts with password here,
        ' not token.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/" & linkId & "/" & _
                                                  "?password=" & encodeParam(password) & _
                                                  "&jsoninfo=" & encodeParam(jsoninfo) & _
                                                  "&recipientMail=" & encodeParam(recipientMail) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty publicLinkForEndUserResponse.
        If response = "" Then
            RaiseEvent getPublicLinkDidFinish(Nothing)
            Return New Model.API.publicLinkForEndUserResponse
        End If
        ' A reply that is not a JSON object fails here, before any event is raised.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim publicLinkResponse As Model.API.publicLinkForEndUserResponse = http.deserializeDictionary(GetType(Model.API.publicLinkForEndUserResponse), responseDictionary)

        RaiseEvent getPublicLinkDidFinish(publicLinkResponse)
        Return publicLinkResponse
    End Function
    Public Sub getPublicLink_async(ByVal linkId As String, ByVal password As String, ByVal jsoninfo As String, ByVal recipientMail As String, Optional ByVal largeRequest As Boolean = False)
        ' The captured arguments are linkId, password, jsoninfo, recipientMail and largeRequest,
        ' in signature order.
        Dim getPublicLinkThread As New Thread(Sub() http.runAsyncCall(Sub() getPublicLink(linkId, password, jsoninfo, recipientMail, largeRequest), Sub() RaiseEvent getPublicLinkDidFinish(Nothing)))
        getPublicLinkThread.Start()
    End Sub


    ''' <summary>
    ''' Raised by addAttemptToPublicLink with its basicResponse, or with Nothing.
    ''' </summary>
    Event addAttemptToPublicLinkDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' attempts is a String, so the count is sent as whatever text the caller formats; '3' is sent
    ''' as 'attempts=3'. No token is sent.
    ''' </summary>
    Public Function addAttemptToPublicLink(ByVal linkId As String, ByVal attempts As String, Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route publicLink/update/{linkId}/, with linkId placed into the path unescaped and a
        ' single query parameter.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/update/" & linkId & "/" & _
                                                  "?attempts=" & encodeParam(attempts) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch: Nothing to handlers, an empty basicResponse to the caller.
        If response = "" Then
            RaiseEvent addAttemptToPublicLinkDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Parsing follows the shared pattern.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent addAttemptToPublicLinkDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub addAttemptToPublicLink_async(ByVal linkId As String, ByVal attempts As String, Optional ByVal largeRequest As Boolean = False)
        ' Only linkId, attempts and largeRequest are captured.
        Dim addAttemptToPublicLinkThread As New Thread(Sub() http.runAsyncCall(Sub() addAttemptToPublicLink(linkId, attempts, largeRequest), Sub() RaiseEvent addAttemptToPublicLinkDidFinish(Nothing)))
        addAttemptToPublicLinkThread.Start()
    End Sub


    ''' <summary>
    ''' Raised by sendPublicLinkByMail.
    ''' </summary>
    Event sendPublicLinkByMailDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' The To and Cco address lists are each sent as one escaped value. Their commas become %2C
    ''' rather than separating query parameters.
    ''' </summary>
    Public Function sendPublicLinkByMail(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, _
                        ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, _
                        ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route publicLink/send/{linkId}/, with linkId unescaped in the path and the five other
        ' values in the query.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/publicLink/send/" & linkId & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&toMailsSeparatedByComma=" & encodeParam(toMailsSeparatedByComma) & _
                                                  "&CcoMailsSeparatedByComma=" & encodeParam(CcoMailsSeparatedByComma) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty basicResponse.
        If response = "" Then
            RaiseEvent sendPublicLinkByMailDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Parsed as in the other calls.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent sendPublicLinkByMailDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub sendPublicLinkByMail_async(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, _
                                                    ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, _
                                                    ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' The lambda keeps linkId first, then token and deviceID, matching the signature.
        Dim sendPublicLinkByMailThread As New Thread(Sub() http.runAsyncCall(Sub() sendPublicLinkByMail(linkId, token, deviceID, toMailsSeparatedByComma, CcoMailsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent sendPublicLinkByMailDidFinish(Nothing)))
        sendPublicLinkByMailThread.Start()
    End Sub

    'Aggiunge la riga all'interno della tabella MAIL_SENT senza effettivamente mandare la mail
    Event addMailSentEntryDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Same parameters and order as sendPublicLinkByMail; only the route differs.
    ''' </summary>
    Public Function addMailSentEntry(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, _
                        ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, _
                        ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route fileActions/addMailSentEntry/send/{linkId}/. The query part is identical to
        ' sendPublicLinkByMail's.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/addMailSentEntry/send/" & linkId & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&toMailsSeparatedByComma=" & encodeParam(toMailsSeparatedByComma) & _
                                                  "&CcoMailsSeparatedByComma=" & encodeParam(CcoMailsSeparatedByComma) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch, as elsewhere.
        If response = "" Then
            RaiseEvent addMailSentEntryDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Parsing matches sendPublicLinkByMail, mapped to basicResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent addMailSentEntryDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub addMailSentEntry_async(ByVal linkId As String, ByVal token As String, ByVal deviceID As String, _
                                                    ByVal toMailsSeparatedByComma As String, ByVal CcoMailsSeparatedByComma As String, _
                                                    ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' The lambda spans two lines; the continuation keeps the argument order of
        ' addMailSentEntry.
        Dim addMailSentEntryThread As New Thread(Sub() http.runAsyncCall(Sub() addMailSentEntry(linkId, token, deviceID, toMailsSeparatedByComma, _
                                                                        CcoMailsSeparatedByComma, locale, largeRequest), Sub() RaiseEvent addMailSentEntryDidFinish(Nothing)))
        addMailSentEntryThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by renameSingleFile.
    ''' </summary>
    Event renameSingleFileDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' fileId goes in the path. newFileName is an escaped query value, so spaces and '&amp;' in the
    ''' name survive the trip: 'a b&amp;c.pdf' is sent as 'a%20b%26c.pdf'.
    ''' </summary>
    Public Function renameSingleFile(ByVal fileId As String, ByVal token As String, ByVal deviceID As String, _
                               ByVal locale As String, ByVal newFileName As String, _
                               ByVal companyId As String, _
                               Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route rename/{fileId}/, with fileId not escaped. locale comes before newFileName in the
        ' query.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/rename/" & fileId & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&newFileName=" & encodeParam(newFileName) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty reply: an empty basicResponse for the caller.
        If response = "" Then
            RaiseEvent renameSingleFileDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' The reply must be a JSON object for the conversion to succeed.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent renameSingleFileDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub renameSingleFile_async(ByVal fileId As String, ByVal token As String, ByVal deviceID As String, _
                               ByVal locale As String, ByVal newFileName As String, _
                               ByVal companyId As String, _
                               Optional ByVal largeRequest As Boolean = False)
        ' The parameter order is fileId, token, deviceID, locale, newFileName, companyId, and the
        ' lambda repeats it across the line break. Putting newFileName and locale in the wrong
        ' order would still compile.
        Dim renameThread As New Thread(Sub() http.runAsyncCall(Sub() renameSingleFile(fileId, token, deviceID, _
                                                              locale, newFileName, companyId, largeRequest), Sub() RaiseEvent renameSingleFileDidFinish(Nothing)))
        renameThread.Start()
    End Sub

    ' renameRulesJSON tiene questa forma:

    'ValoriNonVarianti: [
    '    {
    '    posizione: int,
    '    lunghezza: int,
    '    valore: "string"
    '    }
    'ValoriVarianti:  [
    '    {
    '    id: Stringa che identifica la posizione della variante,
    '    tipo: Stringa contenente il tipo della variante (ADDED_BEFORE / ADDED_AFTER / VALUE)
    '    valori: [ Struttura composta da stringhe per specificare la variante
    '        Tag del documento tagHumanValue
    '        "Identificativo" o "Nome": Stringa contenente il nome univoco della variante. Quando si prendono i documenti questi saranno identificati con i valori di questo campo
    '        "pluginName": Stringa opzionale, indica il plugin da utilizzare per ottenere i documenti: se non specificato viene usato tagHumanValue
    '        "pluginMetaData: Stringa invece contenente i dati da passare al plugin (Ad esempio se si usa il plugin tagHumanValue dovrò passare il parametro tagValue: Valore del tag da cercare)
    '    ]
    '    }
    '],
    'NuovoFileName: "Stringa contenente il nuovo nome del file. ATTENZIONE! Evitate caratteri non ammessi nei nomi dei file"}

    ' addFolderPath: se invio come valore della proprietà "pluginName" il valore addFolderPath lo strumento utilizzerà la
    ' cartella considerata come nuovo nome: questo path sarà ridenominato secondo il template suggerito dalla proprietà
    ' pluginMetaData.
    ' pluginMetaData: Contine un array di tag. es: { app: nome-app, customer: cliente }. addFolderPath cerca tutti i tag
    ' contenuti in pluginMetaData: se trova su quella cartella esattamente il valore di quel tag (con la stessa chiave presente)
    ' prende quel tag come parte del percorso della cartella.

    Event renameMultipleFileDidFinish(value As Model.API.metadataListResponse)
    ''' <summary>
    ''' Sends the whole rules document as one escaped query value rather than as a body, since the
    ''' body argument is empty. The full JSON therefore lengthens the URL. Returns a
    ''' metadataListResponse rather than a basicResponse.
    ''' </summary>
    Public Function renameMultipleFile(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                       ByVal fileIdsSeparatedByComma As String, _
                                       ByVal renameRulesJSON As String, _
                                       ByVal companyId As String, _
                                       Optional ByVal largeRequest As Boolean = False) As Model.API.metadataListResponse
        ' The JSON braces, quotes and colons in renameRulesJSON are all percent-escaped by
        ' encodeParam, so the server receives them as one parameter.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/renameMultiple/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&renameRulesJSON=" & encodeParam(renameRulesJSON) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty metadataListResponse.
        If response = "" Then
            RaiseEvent renameMultipleFileDidFinish(Nothing)
            Return New Model.API.metadataListResponse
        End If
        ' Same parser and length limit as the other calls.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim filesResponse As Model.API.metadataListResponse = http.deserializeDictionary(GetType(Model.API.metadataListResponse), responseDictionary)

        ' Handlers get the same metadataListResponse instance that is returned.
        RaiseEvent renameMultipleFileDidFinish(filesResponse)
        Return filesResponse
    End Function
    Public Sub renameMultipleFile_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                       ByVal fileIdsSeparatedByComma As String, _
                                       ByVal renameRulesJSON As String, _
                                       ByVal companyId As String, _
                                       Optional ByVal largeRequest As Boolean = False)
        ' The captured order is token, deviceID, locale, ids, rules, companyId, largeRequest.
        Dim renameThread As New Thread(Sub() http.runAsyncCall(Sub() renameMultipleFile(token, deviceID, locale, fileIdsSeparatedByComma, renameRulesJSON, companyId, largeRequest), Sub() RaiseEvent renameMultipleFileDidFinish(Nothing)))
        renameThread.Start()
    End Sub

    ''' <summary>
    ''' Carries the metadataListResponse of encryptFiles.
    ''' </summary>
    Event encryptFilesDidFinish(value As Model.API.metadataListResponse)
    ''' <summary>
    ''' deleteOriginal and encryptAsHtml are Strings, not Booleans. Whatever text the caller passes,
    ''' such as 'true' or 'True', is escaped and sent as is, without checking.
    ''' </summary>
    Public Function encryptFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                       ByVal fileIdsSeparatedByComma As String, _
                                       ByVal password As String, _
                                       ByVal deleteOriginal As String, _
                                       ByVal encryptAsHtml As String, _
                                       ByVal companyId As String, _
                                       Optional ByVal largeRequest As Boolean = False) As Model.API.metadataListResponse
        ' Eight escaped query values after fileActions/encryptFiles/, with an empty body.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/encryptFiles/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&password=" & encodeParam(password) & _
                                                  "&deleteOriginal=" & encodeParam(deleteOriginal) & _
                                                  "&encryptAsHtml=" & encodeParam(encryptAsHtml) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty reply: an empty metadataListResponse to the caller and Nothing to handlers.
        If response = "" Then
            RaiseEvent encryptFilesDidFinish(Nothing)
            Return New Model.API.metadataListResponse
        End If
        ' Parsed like the other replies.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim filesResponse As Model.API.metadataListResponse = http.deserializeDictionary(GetType(Model.API.metadataListResponse), responseDictionary)

        RaiseEvent encryptFilesDidFinish(filesResponse)
        Return filesResponse
    End Function
    Public Sub encryptFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                       ByVal fileIdsSeparatedByComma As String, _
                                       ByVal password As String, _
                                       ByVal deleteOriginal As String, _
                                       ByVal encryptAsHtml As String, _
                                       ByVal companyId As String, _
                                       Optional ByVal largeRequest As Boolean = False)
        ' The two flag strings sit next to each other in the lambda, so swapping them would
        ' compile and change the request.
        Dim encryptThread As New Thread(Sub() http.runAsyncCall(Sub() encryptFiles(token, deviceID, locale, fileIdsSeparatedByComma, password, deleteOriginal, encryptAsHtml, companyId, largeRequest), Sub() RaiseEvent encryptFilesDidFinish(Nothing)))
        encryptThread.Start()
    End Sub

    ''' <summary>
    ''' Carries the metadataListResponse of decryptFiles.
    ''' </summary>
    Event decryptFilesDidFinish(value As Model.API.metadataListResponse)
    ''' <summary>
    ''' Counterpart of encryptFiles without the two flag strings. It takes the same id list and
    ''' password and returns a metadataListResponse.
    ''' </summary>
    Public Function decryptFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, _
                                       ByVal companyId As String, Optional ByVal largeRequest As Boolean = False) As Model.API.metadataListResponse
        ' Six escaped query values after fileActions/decryptFiles/.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/decryptFiles/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&password=" & encodeParam(password) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch.
        If response = "" Then
            RaiseEvent decryptFilesDidFinish(Nothing)
            Return New Model.API.metadataListResponse
        End If
        ' Parsing is shared with encryptFiles.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim filesResponse As Model.API.metadataListResponse = http.deserializeDictionary(GetType(Model.API.metadataListResponse), responseDictionary)

        RaiseEvent decryptFilesDidFinish(filesResponse)
        Return filesResponse
    End Function
    Public Sub decryptFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, ByVal fileIdsSeparatedByComma As String, ByVal password As String, _
                                       ByVal companyId As String, Optional ByVal largeRequest As Boolean = False)
        ' The thread runs decryptFiles and falls back to decryptFilesDidFinish.
        Dim decryptThread As New Thread(Sub() http.runAsyncCall(Sub() decryptFiles(token, deviceID, locale, fileIdsSeparatedByComma, password, companyId, largeRequest), Sub() RaiseEvent decryptFilesDidFinish(Nothing)))
        decryptThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by tagFiles with a metadataListResponse.
    ''' </summary>
    Event tagFilesDidFinish(value As Model.API.metadataListResponse)
    ''' <summary>
    ''' tagsSeparatedByComma is one escaped value, so tags 'x,y' go out as
    ''' 'tagsSeparatedByComma=x%2Cy'. This call returns a metadataListResponse, while
    ''' untagMultipleFiles and removeAllTagsFromMultipleFiles return basicResponse.
    ''' </summary>
    Public Function tagFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                           ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, _
                                           ByVal companyId As String, _
                                           Optional ByVal largeRequest As Boolean = False) As Model.API.metadataListResponse
        ' '?token=' is written inside the route literal here rather than as a separate piece. The
        ' URL still has the same 'route/?token=' form as the others.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/tagFiles/?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&tagsSeparatedByComma=" & encodeParam(tagsSeparatedByComma) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty metadataListResponse.
        If response = "" Then
            RaiseEvent tagFilesDidFinish(Nothing)
            Return New Model.API.metadataListResponse
        End If
        ' Mapped to metadataListResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim filesResponse As Model.API.metadataListResponse = http.deserializeDictionary(GetType(Model.API.metadataListResponse), responseDictionary)

        RaiseEvent tagFilesDidFinish(filesResponse)
        Return filesResponse
    End Function
    Public Sub tagFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                          ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, _
                                          ByVal companyId As String, _
                                          Optional ByVal largeRequest As Boolean = False)
        ' The lambda is wrapped over three lines but keeps the signature order.
        Dim tagThread As New Thread(Sub() http.runAsyncCall(Sub() tagFiles(token, deviceID, locale, _
                                                   fileIdsSeparatedByComma, tagsSeparatedByComma, _
                                                   companyId, largeRequest), Sub() RaiseEvent tagFilesDidFinish(Nothing)))
        tagThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by untagMultipleFiles with a basicResponse.
    ''' </summary>
    Event untagMultipleFilesDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Same parameters as tagFiles, but the result is a basicResponse.
    ''' </summary>
    Public Function untagMultipleFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                           ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, _
                                           ByVal companyId As String, _
                                           Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route untagMultipleFiles/, with '?token=' written inside the literal as in tagFiles.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/untagMultipleFiles/?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&tagsSeparatedByComma=" & encodeParam(tagsSeparatedByComma) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch.
        If response = "" Then
            RaiseEvent untagMultipleFilesDidFinish(Nothing)
            Return New Model.basicResponse
        End If
        ' The local is named filesResponse but holds a basicResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim filesResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent untagMultipleFilesDidFinish(filesResponse)
        Return filesResponse
    End Function
    Public Sub untagMultipleFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                           ByVal fileIdsSeparatedByComma As String, ByVal tagsSeparatedByComma As String, _
                                           ByVal companyId As String, _
                                           Optional ByVal largeRequest As Boolean = False)
        ' The local is named tagThread, as in tagFiles_async, but it runs untagMultipleFiles and
        ' falls back to untagMultipleFilesDidFinish.
        Dim tagThread As New Thread(Sub() http.runAsyncCall(Sub() untagMultipleFiles(token, deviceID, locale, _
                                                   fileIdsSeparatedByComma, tagsSeparatedByComma, _
                                                   companyId, largeRequest), Sub() RaiseEvent untagMultipleFilesDidFinish(Nothing)))
        tagThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by removeAllTagsFromMultipleFiles.
    ''' </summary>
    Event removeAllTagsFromMultipleFilesDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Takes no tag list, only the file ids, company, locale and credentials.
    ''' </summary>
    Public Function removeAllTagsFromMultipleFiles(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                           ByVal fileIdsSeparatedByComma As String, _
                                           ByVal companyId As String, _
                                           Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Five escaped query values after removeAllTagsFromMultipleFiles/.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/removeAllTagsFromMultipleFiles/?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply yields an empty basicResponse.
        If response = "" Then
            RaiseEvent removeAllTagsFromMultipleFilesDidFinish(Nothing)
            Return New Model.basicResponse
        End If
        ' Parsed as in the other calls.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim filesResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent removeAllTagsFromMultipleFilesDidFinish(filesResponse)
        Return filesResponse
    End Function
    Public Sub removeAllTagsFromMultipleFiles_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                           ByVal fileIdsSeparatedByComma As String, _
                                           ByVal companyId As String, _
                                           Optional ByVal largeRequest As Boolean = False)
        ' Reuses the tagThread name; the fallback raises removeAllTagsFromMultipleFilesDidFinish.
        Dim tagThread As New Thread(Sub() http.runAsyncCall(Sub() removeAllTagsFromMultipleFiles(token, deviceID, locale, _
                                                   fileIdsSeparatedByComma, _
                                                   companyId, largeRequest), Sub() RaiseEvent removeAllTagsFromMultipleFilesDidFinish(Nothing)))
        tagThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by changeFileOwner.
    ''' </summary>
    Event changeFileOwnerDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' newOwnerId is sent as an escaped query value alongside the id list, so several files move to
    ''' one owner in a single request.
    ''' </summary>
    Public Function changeFileOwner(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                           ByVal fileIdsSeparatedByComma As String, ByVal newOwnerId As String, _
                                           ByVal companyId As String, _
                                           Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' '?token=' is written inside the route literal, as in the tag calls.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/changeFileOwner/?token=" & encodeParam(token) & _
                                                  "&deviceID=" & encodeParam(deviceID) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&fileIdsSeparatedByComma=" & encodeParam(fileIdsSeparatedByComma) & _
                                                  "&newOwnerId=" & encodeParam(newOwnerId) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch.
        If response = "" Then
            RaiseEvent changeFileOwnerDidFinish(Nothing)
            Return New Model.basicResponse
        End If
        ' Mapped to basicResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim filesResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent changeFileOwnerDidFinish(filesResponse)
        Return filesResponse
    End Function
    Public Sub changeFileOwner_async(ByVal token As String, ByVal deviceID As String, ByVal locale As String, _
                                           ByVal fileIdsSeparatedByComma As String, ByVal newOwnerId As String, _
                                           ByVal companyId As String, _
                                           Optional ByVal largeRequest As Boolean = False)
        ' Captures newOwnerId between the ids and companyId, matching the signature.
        Dim tagThread As New Thread(Sub() http.runAsyncCall(Sub() changeFileOwner(token, deviceID, locale, _
                                                   fileIdsSeparatedByComma, newOwnerId, _
                                                   companyId, largeRequest), Sub() RaiseEvent changeFileOwnerDidFinish(Nothing)))
        tagThread.Start()
    End Sub

    ' Dato l'id del documento e
    ' Ottiene, per l'utente passato, la notificazione associata al documento, se l'utente non è il proprietario del documento.
    ' Nel caso l'utente sia il proprietario la funzione restituisce una stringa vuota

    Event getNotificationsForFileDidFinish(value As Model.API.fileNotificationResponse)
    ''' <summary>
    ''' A GET with fileId and userMail both in the path, neither escaped, so they appear in the URL
    ''' exactly as passed.
    ''' </summary>
    Public Function getNotificationsForFile(ByVal fileId As String, ByVal userMail As String, _
                ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                ByVal locale As String, _
                Optional ByVal largeRequest As Boolean = False) As Model.API.fileNotificationResponse
        ' For fileId '42' the path is 'fileActions/fileNotifications/42/{userMail}/', followed by
        ' four escaped query values.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/fileNotifications/" & fileId & "/" & userMail & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)

        ' Handlers get Nothing here, and the caller gets an empty fileNotificationResponse.
        If response = "" Then
            RaiseEvent getNotificationsForFileDidFinish(Nothing)
            Return New Model.API.fileNotificationResponse
        End If
        ' A reply that is not a JSON object throws here.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim fileNotificationsResponse As Model.API.fileNotificationResponse = http.deserializeDictionary(GetType(Model.API.fileNotificationResponse), responseDictionary)

        RaiseEvent getNotificationsForFileDidFinish(fileNotificationsResponse)
        Return fileNotificationsResponse
    End Function
    Public Sub getNotificationsForFile_async(ByVal fileId As String, ByVal userMail As String, _
                ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                ByVal locale As String, _
                Optional ByVal largeRequest As Boolean = False)
        ' fileId and userMail lead the captured arguments, as in the signature.
        Dim tagThread As New Thread(Sub() http.runAsyncCall(Sub() getNotificationsForFile(fileId, userMail, _
                                                   token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent getNotificationsForFileDidFinish(Nothing)))
        tagThread.Start()
    End Sub

    ' Ottiene tutte le notifiche associate ai documenti per tale utente.
    ' Una notifica è associata a un documento se l'utente sopra specificato non possiede quel documento.

    Event getNotificationsForUserDidFinish(value As Model.API.fileNotificationListResponse)
    ''' <summary>
    ''' numberOfResults and offset are Strings escaped like the rest; '20' and '40' give
    ''' '&amp;numberOfResults=20&amp;offset=40'. They are not parsed here, so a non-numeric value is
    ''' sent as is.
    ''' </summary>
    Public Function getNotificationsForUser(ByVal userMail As String, _
                ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, _
                Optional ByVal largeRequest As Boolean = False) As Model.API.fileNotificationListResponse
        ' userMail goes unescaped into the path after userFileNotifications/.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/userFileNotifications/" & userMail & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&numberOfResults=" & encodeParam(numberOfResults) & _
                                                  "&offset=" & encodeParam(offset) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)

        ' An empty reply returns an empty fileNotificationListResponse.
        If response = "" Then
            RaiseEvent getNotificationsForUserDidFinish(Nothing)
            Return New Model.API.fileNotificationListResponse
        End If
        ' Mapped to the list response type.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim fileNotificationsResponse As Model.API.fileNotificationListResponse = http.deserializeDictionary(GetType(Model.API.fileNotificationListResponse), responseDictionary)

        RaiseEvent getNotificationsForUserDidFinish(fileNotificationsResponse)
        Return fileNotificationsResponse
    End Function
    Public Sub getNotificationsForUser_async(ByVal userMail As String, _
                   ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                   ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, _
                   Optional ByVal largeRequest As Boolean = False)
        ' Captures userMail first, then the credentials and the two paging strings.
        Dim tagThread As New Thread(Sub() http.runAsyncCall(Sub() getNotificationsForUser(userMail, _
                                          token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getNotificationsForUserDidFinish(Nothing)))
        tagThread.Start()
    End Sub

    ' Ottiene tutte le notifiche associate ai documenti per i documenti il cui owner appartiene all' azienda
    ' Una notifica è associata a un documento se l'utente sopra specificato non possiede quel documento.

    Event getNotificationsForCompanyDidFinish(value As Model.API.fileNotificationListResponse)
    ''' <summary>
    ''' Same paging parameters as getNotificationsForUser, but without userMail. The company comes
    ''' only from fromCompanyId.
    ''' </summary>
    Public Function getNotificationsForCompany(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, _
                Optional ByVal largeRequest As Boolean = False) As Model.API.fileNotificationListResponse
        ' No path segment follows companyFileNotifications/; all six values are escaped query
        ' parameters.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/companyFileNotifications/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&numberOfResults=" & encodeParam(numberOfResults) & _
                                                  "&offset=" & encodeParam(offset) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)

        ' Empty-reply branch.
        If response = "" Then
            RaiseEvent getNotificationsForCompanyDidFinish(Nothing)
            Return New Model.API.fileNotificationListResponse
        End If
        ' Mapped to fileNotificationListResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim fileNotificationsResponse As Model.API.fileNotificationListResponse = http.deserializeDictionary(GetType(Model.API.fileNotificationListResponse), responseDictionary)

        RaiseEvent getNotificationsForCompanyDidFinish(fileNotificationsResponse)
        Return fileNotificationsResponse
    End Function
    Public Sub getNotificationsForCompany_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                   ByVal numberOfResults As String, ByVal offset As String, ByVal locale As String, _
                   Optional ByVal largeRequest As Boolean = False)
        ' The local is named tagThread; it runs getNotificationsForCompany.
        Dim tagThread As New Thread(Sub() http.runAsyncCall(Sub() getNotificationsForCompany(token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getNotificationsForCompanyDidFinish(Nothing)))
        tagThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by setNotificationForFile.
    ''' </summary>
    Event setNotificationForFileDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' notificationDateInUTC and message are escaped query values; the date text is sent in the
    ''' caller's format.
    ''' </summary>
    Public Function setNotificationForFile(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, _
                 ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                 ByVal locale As String, ByVal notificationDateInUTC As String, ByVal message As String, _
                 Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Unlike the other list parameters, fileIdsSeparatedByComma goes into the path unescaped.
        ' Ids '12,13' give 'fileActions/setNotificationForFile/12,13/{userMail}/add/?token=...'
        ' with the commas intact. The fixed 'add/' segment follows userMail.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/setNotificationForFile/" & fileIdsSeparatedByComma & "/" & userMail & "/" & "add/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&notificationDateInUTC=" & encodeParam(notificationDateInUTC) & _
                                                  "&message=" & encodeParam(message) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty basicResponse.
        If response = "" Then
            RaiseEvent setNotificationForFileDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Parsed like the others.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent setNotificationForFileDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub setNotificationForFile_async(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, _
                 ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                 ByVal locale As String, ByVal notificationDateInUTC As String, ByVal message As String, _
                 Optional ByVal largeRequest As Boolean = False)
        ' Captures all eight strings plus largeRequest in signature order.
        Dim setNotificationFileThread As New Thread(Sub() http.runAsyncCall(Sub() setNotificationForFile(fileIdsSeparatedByComma, userMail, _
                    token, deviceId, fromCompanyId, locale, notificationDateInUTC, message, largeRequest), Sub() RaiseEvent setNotificationForFileDidFinish(Nothing)))
        setNotificationFileThread.Start()
    End Sub

    ''' <summary>
    ''' Raised by removeNotificationForFile.
    ''' </summary>
    Event removeNotificationForFileDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' Takes the same leading parameters as setNotificationForFile, without the date and message.
    ''' </summary>
    Public Function removeNotificationForFile(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, _
             ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
             ByVal locale As String, _
             Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Same path shape as setNotificationForFile, but with route removeNotificationForFile and
        ' the fixed segment 'remove/'. The ids and userMail are again in the path unescaped.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/removeNotificationForFile/" & fileIdsSeparatedByComma & "/" & userMail & "/" & "remove/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch.
        If response = "" Then
            RaiseEvent removeNotificationForFileDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Mapped to basicResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent removeNotificationForFileDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub removeNotificationForFile_async(ByVal fileIdsSeparatedByComma As String, ByVal userMail As String, _
             ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
             ByVal locale As String, _
             Optional ByVal largeRequest As Boolean = False)
        ' The fallback raises removeNotificationForFileDidFinish.
        Dim removeNotificationFileThread As New Thread(Sub() http.runAsyncCall(Sub() removeNotificationForFile(fileIdsSeparatedByComma, userMail, _
                token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent removeNotificationForFileDidFinish(Nothing)))
        removeNotificationFileThread.Start()
    End Sub

    ' Ottiene la lista dei tipi di documento associati all' azienda o dall' utente
    Event getDocumentTypesDidFinish(value As Model.API.documentTypesResponse)
    ''' <summary>
    ''' A GET with no path segment; it returns a documentTypesResponse.
    ''' </summary>
    Public Function getDocumentTypes(ByVal token As String, ByVal deviceId As String, _
                    ByVal fromCompanyId As String, ByVal locale As String, _
                    Optional ByVal largeRequest As Boolean = False) As Model.API.documentTypesResponse
        ' Four escaped query values after fileActions/documentTypes/.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/documentTypes/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)

        ' An empty reply returns an empty documentTypesResponse.
        If response = "" Then
            RaiseEvent getDocumentTypesDidFinish(Nothing)
            Return New Model.API.documentTypesResponse
        End If

        ' Parsed like the other replies.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim documentTypesResponse As Model.API.documentTypesResponse = http.deserializeDictionary(GetType(Model.API.documentTypesResponse), responseDictionary)

        RaiseEvent getDocumentTypesDidFinish(documentTypesResponse)
        Return documentTypesResponse
    End Function
    Public Sub getDocumentTypes_async(ByVal token As String, ByVal deviceId As String, _
                    ByVal fromCompanyId As String, ByVal locale As String, _
                    Optional ByVal largeRequest As Boolean = False)
        ' Captures the four strings and largeRequest.
        Dim getDocumentTypesThread As New Thread(Sub() http.runAsyncCall(Sub() getDocumentTypes(token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent getDocumentTypesDidFinish(Nothing)))
        getDocumentTypesThread.Start()
    End Sub

    ' Rimuove il tipo specificato. Questa funzione impedisce di rimuovere un tipo associato ai documenti
    Event removeDocumentTypeDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' documentTypeId is the first parameter and becomes a path segment.
    ''' </summary>
    Public Function removeDocumentType(ByVal documentTypeId As String, ByVal token As String, ByVal deviceId As String, _
                               ByVal fromCompanyId As String, ByVal locale As String, _
                               Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' documentTypeId goes unescaped into the path after documentTypes/remove/.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/documentTypes/remove/" & documentTypeId & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' Empty-reply branch.
        If response = "" Then
            RaiseEvent removeDocumentTypeDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Mapped to basicResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent removeDocumentTypeDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub removeDocumentType_async(ByVal documentTypeId As String, ByVal token As String, ByVal deviceId As String, _
                               ByVal fromCompanyId As String, ByVal locale As String, _
                               Optional ByVal largeRequest As Boolean = False)
        ' The lambda keeps documentTypeId first.
        Dim removeDocumentTypeThread As New Thread(Sub() http.runAsyncCall(Sub() removeDocumentType(documentTypeId, token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent removeDocumentTypeDidFinish(Nothing)))
        removeDocumentTypeThread.Start()
    End Sub

    ' Aggiunge un nuovo tipo all' azienda o all' utente
    Event addDocumentTypeDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' fieldsArrayJSON is JSON text passed as one escaped query value, and nothing here parses or
    ''' checks it. name is escaped the same way.
    ''' </summary>
    Public Function addDocumentType(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                                    ByVal name As String, ByVal fieldsArrayJSON As String, ByVal locale As String, _
                                    Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route documentTypes/add/, with six escaped query values.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/documentTypes/add/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&name=" & encodeParam(name) & _
                                                  "&fieldsArrayJSON=" & encodeParam(fieldsArrayJSON) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty basicResponse.
        If response = "" Then
            RaiseEvent addDocumentTypeDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Parsed like the others.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent addDocumentTypeDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub addDocumentType_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                                    ByVal name As String, ByVal fieldsArrayJSON As String, ByVal locale As String, _
                                    Optional ByVal largeRequest As Boolean = False)
        ' Captures name and fieldsArrayJSON between fromCompanyId and locale, matching the
        ' signature.
        Dim addDocumentTypeThread As New Thread(Sub() http.runAsyncCall(Sub() addDocumentType(token, deviceId, fromCompanyId, name, fieldsArrayJSON, locale, largeRequest), Sub() RaiseEvent addDocumentTypeDidFinish(Nothing)))
        addDocumentTypeThread.Start()
    End Sub

    ' Aggiunge le coordinate volute in base al tipo di documento e all'oggetto documento campionato specificato
    ' addDocumentType deve essere fatta prima di chiamare questa funzione
    Event addCoordinatesToDocumentTypeDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' The only method here that passes a request body: postStream is the third argument to
    ''' http.callRESTfunction, where every other call passes an empty string. documentTypeId and
    ''' templateDocumentId are query values, not path segments.
    ''' </summary>
    Public Function addCoordinatesToDocumentType(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                                                 ByVal documentTypeId As String, ByVal templateDocumentId As String, _
                                                 ByVal locale As String, ByVal postStream As String, _
                                                 Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route documentTypes/addcoordinates/. The query carries the ids, while the body carries
        ' postStream unescaped.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/documentTypes/addcoordinates/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&documentTypeId=" & encodeParam(documentTypeId) & _
                                                  "&templateDocumentId=" & encodeParam(templateDocumentId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", postStream, Nothing, True, 0, largeRequest)
        ' Empty-reply branch.
        If response = "" Then
            RaiseEvent addCoordinatesToDocumentTypeDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Parsed like the other replies.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent addCoordinatesToDocumentTypeDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub addCoordinatesToDocumentType_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                                                 ByVal documentTypeId As String, ByVal templateDocumentId As String, _
                                                 ByVal locale As String, ByVal postStream As String, _
                                                 Optional ByVal largeRequest As Boolean = False)
        ' postStream is captured with the other strings, so the whole body is held by the lambda
        ' until the thread runs.
        Dim addTheCoordinatesToDocumentTypeThread As New Thread(Sub() http.runAsyncCall(Sub() addCoordinatesToDocumentType(token, deviceId, fromCompanyId, documentTypeId, templateDocumentId, locale, postStream, largeRequest), Sub() RaiseEvent addCoordinatesToDocumentTypeDidFinish(Nothing)))
        addTheCoordinatesToDocumentTypeThread.Start()
    End Sub

    ' Aggiunge il tipo all documento
    ' addDocumentType deve essere fatta prima di chiamare questa funzione
    Event tagDocumentTypeDidFinish(value As Model.basicResponse)
    ''' <summary>
    ''' documentId and documentTypeId are query values here. nameValuePairJSON is sent as one
    ''' escaped string.
    ''' </summary>
    Public Function tagDocumentType(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                                    ByVal documentId As String, ByVal documentTypeId As String, _
                                    ByVal nameValuePairJSON As String, ByVal locale As String, _
                                    Optional ByVal largeRequest As Boolean = False) As Model.basicResponse
        ' Route documentTypes/tag/, with seven escaped query values and no body.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/documentTypes/tag/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&documentId=" & encodeParam(documentId) & _
                                                  "&documentTypeId=" & encodeParam(documentTypeId) & _
                                                  "&nameValuePairJSON=" & encodeParam(nameValuePairJSON) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply returns an empty basicResponse.
        If response = "" Then
            RaiseEvent tagDocumentTypeDidFinish(Nothing)
            Return New Model.basicResponse
        End If

        ' Mapped to basicResponse.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim metadataResponse As Model.basicResponse = http.deserializeDictionary(GetType(Model.basicResponse), responseDictionary)

        RaiseEvent tagDocumentTypeDidFinish(metadataResponse)
        Return metadataResponse
    End Function
    Public Sub tagDocumentType_async(ByVal token As String, ByVal deviceId As String, ByVal fromCompanyId As String, _
                                    ByVal documentId As String, ByVal documentTypeId As String, _
                                    ByVal nameValuePairJSON As String, ByVal locale As String, _
                                    Optional ByVal largeRequest As Boolean = False)
        ' The fallback raises tagDocumentTypeDidFinish.
        Dim tagWithDocumentTypeThread As New Thread(Sub() http.runAsyncCall(Sub() tagDocumentType(token, deviceId, fromCompanyId, documentId, documentTypeId, nameValuePairJSON, locale, largeRequest), Sub() RaiseEvent tagDocumentTypeDidFinish(Nothing)))
        tagWithDocumentTypeThread.Start()
    End Sub

    ''' <summary>
    ''' Carries a single documentTypeResponse, not the plural documentTypesResponse.
    ''' </summary>
    Event getDocumentTypeDidFinish(value As Model.API.documentTypeResponse)
    ''' <summary>
    ''' Looks up a document type by fileId, which goes in the path as documentTypes/get/{fileId}/,
    ''' and returns a documentTypeResponse. This is the single-type counterpart of getDocumentTypes.
    ''' </summary>
    Public Function getDocumentType(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, _
                    ByVal fromCompanyId As String, ByVal locale As String, _
                    Optional ByVal largeRequest As Boolean = False) As Model.API.documentTypeResponse
        ' fileId is placed in the path unescaped, and four escaped query values follow.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/documentTypes/get/" & fileId & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&fromCompanyId=" & encodeParam(fromCompanyId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)

        ' An empty reply returns an empty documentTypeResponse.
        If response = "" Then
            RaiseEvent getDocumentTypeDidFinish(Nothing)
            Return New Model.API.documentTypeResponse
        End If

        ' The local is named documentTypesResponse but holds the singular type.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim documentTypesResponse As Model.API.documentTypeResponse = http.deserializeDictionary(GetType(Model.API.documentTypeResponse), responseDictionary)

        RaiseEvent getDocumentTypeDidFinish(documentTypesResponse)
        Return documentTypesResponse
    End Function
    Public Sub getDocumentType_async(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, _
                    ByVal fromCompanyId As String, ByVal locale As String, _
                    Optional ByVal largeRequest As Boolean = False)
        ' Captures fileId first, as in the signature.
        Dim getDocumentTypeThread As New Thread(Sub() http.runAsyncCall(Sub() getDocumentType(fileId, token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent getDocumentTypeDidFinish(Nothing)))
        getDocumentTypeThread.Start()
    End Sub

    ''' <summary>
    ''' Carries a fullPreviewResponse.
    ''' </summary>
    Event getFullPreviewDidFinish(value As Model.API.fullPreviewResponse)
    ''' <summary>
    ''' offset and numberOfPages are Strings escaped into the query; '0' and '5' give
    ''' '&amp;offset=0&amp;numberOfPages=5'. fileId goes in the path.
    ''' </summary>
    Public Function getFullPreview(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, ByVal offset As String, ByVal numberOfPages As String, Optional ByVal largeRequest As Boolean = False) As Model.API.fullPreviewResponse
        ' For fileId '42' the path is 'fileActions/fullPreview/42/', followed by six escaped query
        ' values.
        Dim response As String = http.callRESTfunction(http.baseURL & "fileActions/fullPreview/" & fileId & "/" & _
                                                  "?token=" & encodeParam(token) & _
                                                  "&deviceId=" & encodeParam(deviceId) & _
                                                  "&locale=" & encodeParam(locale) & _
                                                  "&companyId=" & encodeParam(companyId) & _
                                                  "&offset=" & encodeParam(offset) & _
                                                  "&numberOfPages=" & encodeParam(numberOfPages) & _
                                                  "", "GET", "", Nothing, True, 0, largeRequest)

        ' An empty reply returns an empty fullPreviewResponse.
        If response = "" Then
            RaiseEvent getFullPreviewDidFinish(Nothing)
            Return New Model.API.fullPreviewResponse
        End If

        ' Large previews rely on the raised MaxJsonLength to be parsed instead of rejected.
        Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = 2147483644}).DeserializeObject(response)
        Dim fullPreviewResponse As Model.API.fullPreviewResponse = http.deserializeDictionary(GetType(Model.API.fullPreviewResponse), responseDictionary)

        ' Raised with the same reference that is returned.
        RaiseEvent getFullPreviewDidFinish(fullPreviewResponse)
        Return fullPreviewResponse
    End Function
    Public Sub getFullPreview_async(ByVal fileId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal companyId As String, ByVal offset As String, ByVal numberOfPages As String, Optional ByVal largeRequest As Boolean = False)
        ' The local is named ftpThread; it runs getFullPreview and falls back to
        ' getFullPreviewDidFinish.
        Dim ftpThread As New Thread(Sub() http.runAsyncCall(Sub() getFullPreview(fileId, token, deviceId, locale, companyId, offset, numberOfPages, largeRequest), Sub() RaiseEvent getFullPreviewDidFinish(Nothing)))
        ftpThread.Start()
    End Sub
End Class
End Namespace
