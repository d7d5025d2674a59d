' Wraps the metadata endpoints of a REST service, one public function per endpoint. Each function
' builds a URL from http.baseURL, fetches it with http.callRESTfunction, parses the JSON reply
' into a dictionary with JavaScriptSerializer, and maps that dictionary onto a response type with
' http.deserializeDictionary. Before returning, it raises its own finish event with the parsed
' object, or with Nothing when the reply is empty. Each _async sub starts a new thread that hands
' the matching function to Model.http.runAsyncCall, so callers of that form receive the result
' only through the event. The class holds no state between calls: every request carries its own
' token, deviceId and locale.
Imports System.Web.Script.Serialization
Imports System.Threading
Imports System.Collections.Generic

Namespace API_GARRITO

    ''' <summary>
    ''' Events are declared per instance, so a caller must attach handlers (WithEvents or
    ''' AddHandler) to the same instance whose methods it calls. Otherwise the results of the _async
    ''' forms are lost, because those subs return nothing.
    ''' </summary>
    Public Class metadata

#Region "Events"


        ''' <summary>
        ''' Raised by getAllDocuments on both outcomes: with the parsed list, or with Nothing when
        ''' the reply string is empty. The _async wrapper also passes a delegate that raises it with
        ''' Nothing, so handlers must accept Nothing.
        ''' </summary>
        Public Event getAllDocumentsDidFinish(value As metadataListResponse)

        Public Event getAllDocumentsInTrashDidFinish(value As metadataListResponse)

        Public Event searchDidFinish(value As metadataListResponse)

        Public Event searchSimilarDidFinish(value As metadataListResponse)

        Public Event advancedSearchDidFinish(value As metadataListResponse)

        Public Event getUserDocumentsDidFinish(value As metadataListResponse)

        Public Event getUserDocumentsInTrashDidFinish(value As metadataListResponse)

        ''' <summary>
        ''' Carries publicLinkListResponse rather than metadataListResponse. getUserPublicLinks and
        ''' getCompanyPublicLinks deserialize into that type and raise these two events.
        ''' </summary>
        Public Event getUserPublicLinksDidFinish(value As publicLinkListResponse)

        Public Event getCompanyPublicLinksDidFinish(value As publicLinkListResponse)

        ''' <summary>
        ''' The only event here that carries a single publicLinkResponse rather than a list type. It
        ''' pairs with getSpecificPublicLink.
        ''' </summary>
        Public Event getSpecificPublicLinkDidFinish(value As publicLinkResponse)

        Public Event getOldVersionsOfFileDidFinish(value As metadataListResponse)

        Public Event getSpecificDocumentsDidFinish(value As metadataListResponse)
#End Region
#Region "Functions"
        ''' <summary>
        ''' All arguments are strings, and the methods take them in different orders, so a swapped
        ''' argument still compiles. Path values are concatenated into the URL exactly as given;
        ''' query values are percent-encoded.
        ''' </summary>
        Public Function getAllDocuments(token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' Each query value goes through If(x, ""), so Nothing becomes an empty string and its
            ' key is still sent with no value. For example, token Nothing with numberOfResults
            ' "20" and offset "10" gives "?token=&...&numberOfResults=20&offset=10&...". The key
            ' order in the string follows the code, not the parameter list. largeRequest is
            ' forwarded unchanged as the last argument of callRESTfunction.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/all/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            ' An empty reply string is the only case that skips parsing. The event and the return
            ' value then differ: handlers receive Nothing while the caller gets a fresh empty
            ' response object, so synchronous callers never have to check for Nothing.
            If data = "" Then
                RaiseEvent getAllDocumentsDidFinish(Nothing)
                Return New metadataListResponse
            End If
            ' MaxJsonLength is raised far above the serializer's default so that long document
            ' lists are not rejected by the length check. DeserializeObject returns Object, and
            ' the assignment to Dictionary(Of String, Object) requires the reply to be a JSON
            ' object; a top-level array or scalar would not convert.
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            ' The target type is passed explicitly, so objectFromJson is typed only as whatever
            ' deserializeDictionary returns. It is then returned as metadataListResponse through
            ' the function's declared return type.
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            ' Raising the event before Return means handlers run on the calling thread and finish
            ' before the caller sees the value. For the _async form, that calling thread is the
            ' newly started one.
            RaiseEvent getAllDocumentsDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        ''' <summary>
        ''' Takes the same arguments in the same order as getAllDocuments. The lambda captures them
        ''' by reference to these parameters, which are not reassigned here, so the thread sees the
        ''' values given at call time.
        ''' </summary>
        Public Sub getAllDocuments_async(token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            ' The first delegate runs the synchronous function, which raises the event itself. The
            ' second raises the same event with Nothing. runAsyncCall is itself called on the new
            ' thread, so the caller's thread never blocks and the event fires away from it.
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getAllDocuments(token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getAllDocumentsDidFinish(Nothing)))
            ' The thread is started and its reference dropped. Nothing joins or tracks it, so the
            ' only completion signal the caller gets is the event.
            t.Start()
        End Sub

        Public Function getAllDocumentsInTrash(token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' Identical in shape to getAllDocuments except for the path segment
            ' "metadata/alltrash/all/". The query keys are the same and in the same order, so the
            ' two can share calling code apart from the event they raise.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/alltrash/all/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getAllDocumentsInTrashDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent getAllDocumentsInTrashDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub getAllDocumentsInTrash_async(token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getAllDocumentsInTrash(token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getAllDocumentsInTrashDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function search(token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, searchWordsSeparatedByComma As String, ownerMail As String, collectionId As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' Search terms are sent as one comma-joined string and escaped as a whole. For
            ' example, "a b,c" is sent as "a%20b%2Cc"; the comma is encoded too, so any splitting
            ' happens on the server after decoding. ownerMail and collectionId are escaped the
            ' same way and sent even when empty.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/search/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&searchWordsSeparatedByComma=" + Uri.EscapeDataString(If(searchWordsSeparatedByComma, "")) + "&ownerMail=" + Uri.EscapeDataString(If(ownerMail, "")) + "&collectionId=" + Uri.EscapeDataString(If(collectionId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent searchDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent searchDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub search_async(token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, searchWordsSeparatedByComma As String, ownerMail As String, collectionId As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() search(token, deviceId, fromCompanyId, numberOfResults, offset, searchWordsSeparatedByComma, ownerMail, collectionId, locale, largeRequest), Sub() RaiseEvent searchDidFinish(Nothing)))
            t.Start()
        End Sub

        ''' <summary>
        ''' fileId is the fourth argument here but the first in getOldVersionsOfFile. Both are plain
        ''' strings, so a call copied from one method to the other still compiles with the values in
        ''' the wrong slots.
        ''' </summary>
        Public Function searchSimilar(token As String, deviceId As String, fromCompanyId As String, fileId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/searchSimilar/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&fileId=" + Uri.EscapeDataString(If(fileId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent searchSimilarDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent searchSimilarDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub searchSimilar_async(token As String, deviceId As String, fromCompanyId As String, fileId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() searchSimilar(token, deviceId, fromCompanyId, fileId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent searchSimilarDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function advancedSearch(token As String, deviceId As String, locale As String, companyId As String, collectionConditions As String, numberOfResults As String, offset As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' This is the only request in the class sent as "POST". Its body argument is the empty
            ' string, so collectionConditions and every other value still travel in the query
            ' string, percent-encoded like the GET calls. The argument order also differs from the
            ' other methods: locale comes third and the key is companyId, not fromCompanyId.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/advancedSearch/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "&companyId=" + Uri.EscapeDataString(If(companyId, "")) + "&collectionConditions=" + Uri.EscapeDataString(If(collectionConditions, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "", "POST", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent advancedSearchDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent advancedSearchDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub advancedSearch_async(token As String, deviceId As String, locale As String, companyId As String, collectionConditions As String, numberOfResults As String, offset As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() advancedSearch(token, deviceId, locale, companyId, collectionConditions, numberOfResults, offset, largeRequest), Sub() RaiseEvent advancedSearchDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function getUserDocuments(userMail As String, token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' userMail is placed in the path between "metadata/user/" and "/?token=". String
            ' concatenation in VB treats Nothing as empty, so a Nothing userMail yields
            ' "metadata/user//?token=..." rather than an exception. A value containing "/" or "?"
            ' changes the path or starts the query early.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/user/" + userMail + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getUserDocumentsDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent getUserDocumentsDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub getUserDocuments_async(userMail As String, token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getUserDocuments(userMail, token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getUserDocumentsDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function getUserDocumentsInTrash(userMail As String, token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' Same argument order and query keys as getUserDocuments; only the path prefix
            ' "metadata/trash/user/" differs. Both methods return metadataListResponse, so callers
            ' can swap between them by path alone.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/trash/user/" + userMail + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getUserDocumentsInTrashDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent getUserDocumentsInTrashDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub getUserDocumentsInTrash_async(userMail As String, token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getUserDocumentsInTrash(userMail, token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getUserDocumentsInTrashDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function getUserPublicLinks(fromCompanyId As String, userMail As String, token As String, deviceId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As publicLinkListResponse
            ' Two path segments come from arguments, fromCompanyId and then userMail, joined by
            ' "/". So fromCompanyId "7" and userMail "X" give
            ' "metadata/publicLinks/7/X/?token=...". fromCompanyId is not repeated in the query
            ' here, unlike the document methods.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/publicLinks/" + fromCompanyId + "/" + userMail + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getUserPublicLinksDidFinish(Nothing)
                Return New publicLinkListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            ' Deserializes into publicLinkListResponse, which is why the empty-reply branch above
            ' returns a new publicLinkListResponse instead of a metadataListResponse.
            Dim objectFromJson = http.deserializeDictionary(GetType(publicLinkListResponse), dictionary)
            RaiseEvent getUserPublicLinksDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub getUserPublicLinks_async(fromCompanyId As String, userMail As String, token As String, deviceId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getUserPublicLinks(fromCompanyId, userMail, token, deviceId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getUserPublicLinksDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function getCompanyPublicLinks(fromCompanyId As String, token As String, deviceId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As publicLinkListResponse
            ' Uses the same "metadata/publicLinks/" prefix as getUserPublicLinks but with a single
            ' path segment. The two URLs differ only by the trailing user segment, so passing an
            ' empty userMail to getUserPublicLinks gives "publicLinks/7//" rather than this URL.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/publicLinks/" + fromCompanyId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getCompanyPublicLinksDidFinish(Nothing)
                Return New publicLinkListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(publicLinkListResponse), dictionary)
            RaiseEvent getCompanyPublicLinksDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub getCompanyPublicLinks_async(fromCompanyId As String, token As String, deviceId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getCompanyPublicLinks(fromCompanyId, token, deviceId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getCompanyPublicLinksDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function getSpecificPublicLink(fromCompanyId As String, token As String, deviceId As String, linkId As String, locale As String, Optional largeRequest As Boolean = False) As publicLinkResponse
            ' linkId travels in the query, while fromCompanyId is a path segment. There are no
            ' numberOfResults or offset keys, because the reply is a single link rather than a
            ' page.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/specificPublicLink/" + fromCompanyId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&linkId=" + Uri.EscapeDataString(If(linkId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getSpecificPublicLinkDidFinish(Nothing)
                ' Returns a new publicLinkResponse to match the declared type, while the event
                ' still carries Nothing.
                Return New publicLinkResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(publicLinkResponse), dictionary)
            RaiseEvent getSpecificPublicLinkDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub getSpecificPublicLink_async(fromCompanyId As String, token As String, deviceId As String, linkId As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getSpecificPublicLink(fromCompanyId, token, deviceId, linkId, locale, largeRequest), Sub() RaiseEvent getSpecificPublicLinkDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function getOldVersionsOfFile(fileId As String, token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' fileId is the only path value and comes first in the argument list, ahead of token.
            ' The paging keys numberOfResults and offset are sent as given, for example
            ' "&numberOfResults=5&offset=0".
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/versions/" + fileId + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&numberOfResults=" + Uri.EscapeDataString(If(numberOfResults, "")) + "&offset=" + Uri.EscapeDataString(If(offset, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getOldVersionsOfFileDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent getOldVersionsOfFileDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        Public Sub getOldVersionsOfFile_async(fileId As String, token As String, deviceId As String, fromCompanyId As String, numberOfResults As String, offset As String, locale As String, Optional largeRequest As Boolean = False)
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getOldVersionsOfFile(fileId, token, deviceId, fromCompanyId, numberOfResults, offset, locale, largeRequest), Sub() RaiseEvent getOldVersionsOfFileDidFinish(Nothing)))
            t.Start()
        End Sub

        Public Function getSpecificDocuments(documentIdsSeparatedByComma As String, token As String, deviceId As String, fromCompanyId As String, locale As String, Optional largeRequest As Boolean = False) As metadataListResponse
            ' The comma-joined id list becomes a single path segment, unescaped. For example,
            ' "1,2" gives "metadata/specific/1,2/?token=...". There are no paging keys, so the
            ' reply size depends only on how many ids are listed.
            Dim data As String = http.callRESTfunction(http.baseURL + "metadata/specific/" + documentIdsSeparatedByComma + "/?token=" + Uri.EscapeDataString(If(token, "")) + "&deviceId=" + Uri.EscapeDataString(If(deviceId, "")) + "&fromCompanyId=" + Uri.EscapeDataString(If(fromCompanyId, "")) + "&locale=" + Uri.EscapeDataString(If(locale, "")) + "", "GET", "", Nothing, True, 0, largeRequest)
            If data = "" Then
                RaiseEvent getSpecificDocumentsDidFinish(Nothing)
                Return New metadataListResponse
            End If
            Dim dictionary As Dictionary(Of String, Object) = New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(data)
            Dim objectFromJson = http.deserializeDictionary(GetType(metadataListResponse), dictionary)
            RaiseEvent getSpecificDocumentsDidFinish(objectFromJson)
            Return objectFromJson


        End Function

        ''' <summary>
        ''' Like every _async sub in the class, this one mirrors the synchronous argument order
        ''' exactly, so a caller can switch forms without reordering arguments. The result then
        ''' arrives only through getSpecificDocumentsDidFinish.
        ''' </summary>
        Public Sub getSpecificDocuments_async(documentIdsSeparatedByComma As String, token As String, deviceId As String, fromCompanyId As String, locale As String, Optional largeRequest As Boolean = False)
            ' The failure delegate raises getSpecificDocumentsDidFinish with Nothing, the same
            ' value the empty-reply branch raises. A handler therefore cannot tell those two
            ' outcomes apart from the event argument alone.
            Dim t As New Thread(Sub() Model.http.runAsyncCall(Sub() getSpecificDocuments(documentIdsSeparatedByComma, token, deviceId, fromCompanyId, locale, largeRequest), Sub() RaiseEvent getSpecificDocumentsDidFinish(Nothing)))
            t.Start()
        End Sub

#End Region
    End Class

End Namespace
