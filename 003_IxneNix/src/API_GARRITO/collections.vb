' Wraps a REST service's endpoints for standard and smart collections. Each synchronous function
' builds a URL from http.baseURL, a fixed route and escaped query values, then sends it with
' http.callRESTfunction. It parses the JSON reply with JavaScriptSerializer into a dictionary,
' maps that to a response type with http.deserializeDictionary, raises the matching DidFinish
' event and returns the same object. Each _async twin starts a new thread that runs the
' synchronous function through Model.http.runAsyncCall, so its outcome reaches callers only
' through the event. An empty reply gives handlers Nothing but gives synchronous callers a new
' default response object.
Imports System.Web.Script.Serialization

Namespace API_GARRITO
''' <summary>
''' Holds no state apart from event subscriptions: every request takes all its inputs as parameters,
''' so one instance can serve overlapping calls from several threads. Handlers attached to an
''' instance hear about every request made through it, sync or async.
''' </summary>
Public Class collections

    ' events
    Public Event addCollectionDidFinish(ByVal value As basicResponse)
    ''' <summary>
    ''' The add, remove, update and file add/remove events carry basicResponse. A handler gets
    ''' Nothing both when the reply was empty and, on the _async path, when the call threw, so
    ''' Nothing alone does not tell the two apart.
    ''' </summary>
    Public Event removeCollectionDidFinish(ByVal value As basicResponse)
    Public Event updateCollectionDidFinish(ByVal value As basicResponse)
    Public Event addFilesToCollectionDidFinish(ByVal value As basicResponse)
    Public Event removeFilesFromCollectionDidFinish(ByVal value As basicResponse)
    ''' <summary>
    ''' Listing events carry typed lists: standard collections map to collectionListResponse, mixed
    ''' or searched lists to abstractCollectionListResponse, and collection contents to
    ''' metadataListResponse.
    ''' </summary>
    Public Event getUserCollectionsDidFinish(ByVal value As collectionListResponse)
    Public Event getUserCollectionsAndSmartCollectionsDidFinish(ByVal value As abstractCollectionListResponse)
    Public Event getFilesFromCollectionDidFinish(ByVal value As metadataListResponse)
    ''' <summary>
    ''' Shares abstractCollectionListResponse with the all-collections listing, because
    ''' searchCollection queries the same allcollections route with a search suffix.
    ''' </summary>
    Public Event searchCollectionDidFinish(ByVal value As abstractCollectionListResponse)
    ''' <summary>
    ''' The smart-collection events below mirror the standard ones one for one, differing only in
    ''' the route each function calls.
    ''' </summary>
    Public Event getUserSmartCollectionsDidFinish(ByVal value As smartCollectionListResponse)
    Public Event addSmartCollectionDidFinish(ByVal value As basicResponse)
    Public Event removeSmartCollectionDidFinish(ByVal value As basicResponse)
    Public Event updateSmartCollectionDidFinish(ByVal value As basicResponse)
    Public Event getFilesFromSmartCollectionDidFinish(ByVal value As metadataListResponse)

    ' addCollection: Add a collection
    Public Function addCollection(token As String, deviceId As String, locale As String, name As String, userId As String, companyId As String, parentCollectionId As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/standardcollections/add/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&userId=" & Uri.EscapeDataString(If(userId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&parentCollectionId=" & Uri.EscapeDataString(If(parentCollectionId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' Handlers see Nothing here, while the synchronous caller receives a fresh
            ' basicResponse with default field values on the next line. An empty reply therefore
            ' looks different to a handler than to the return-value reader.
            RaiseEvent addCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        ' Raises the serializer's length cap from its default of 2,097,152 characters to just
        ' under Int32.MaxValue, so long replies are parsed instead of rejected for length.
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' DeserializeObject yields a Dictionary only for a top-level JSON object. An array or
        ' scalar reply fails this conversion, and malformed JSON throws inside the serializer.
        ' Nothing here catches either case, so no event is raised and the exception reaches the
        ' caller (on the _async path, Model.http.runAsyncCall, which raises the event with Nothing).
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent addCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Results of the _async form arrive only through addCollectionDidFinish, raised on the new
    ''' thread. Windows Forms handlers must marshal to the UI thread with Invoke before touching
    ''' controls. An exception on this thread makes the event arrive with Nothing.
    ''' </summary>
    Public Sub addCollection_async(token As String, deviceId As String, locale As String, name As String, userId As String, companyId As String, parentCollectionId As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addCollection(token, deviceId, locale, name, userId, companyId, parentCollectionId, largeRequest), Sub() RaiseEvent addCollectionDidFinish(Nothing)))
        ' The thread is never joined and, being created with the default settings, is a foreground
        ' thread. This Sub returns at once, and an unfinished request keeps the process alive
        ' until it ends.
        asyncThread.Start()

    End Sub

    ' removeCollection: Remove a collection
    Public Function removeCollection(token As String, deviceId As String, locale As String, collectionId As String, userId As String, companyId As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/standardcollections/remove/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&collectionId=" & Uri.EscapeDataString(If(collectionId, "")) & "&userId=" & Uri.EscapeDataString(If(userId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' Same empty-reply contract as addCollection: the event gets Nothing and the caller
            ' gets a default basicResponse, and no exception is thrown for the empty case.
            RaiseEvent removeCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' After this parse the event is raised before the Return, so handlers run synchronously on
        ' the calling thread. An exception thrown by a handler escapes the function before the
        ' result is returned.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent removeCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' The lambdas capture these parameters, so the request runs with the values passed to this
    ''' Sub. The Sub lambda calls removeCollection and discards its return value; only the event
    ''' reports the result.
    ''' </summary>
    Public Sub removeCollection_async(token As String, deviceId As String, locale As String, collectionId As String, userId As String, companyId As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeCollection(token, deviceId, locale, collectionId, userId, companyId, largeRequest), Sub() RaiseEvent removeCollectionDidFinish(Nothing)))
        ' Each call gets its own thread, so two removals started back to back may finish, and
        ' raise removeCollectionDidFinish, in either order.
        asyncThread.Start()

    End Sub

    ' updateCollection: Update a collection
    Public Function updateCollection(token As String, deviceId As String, locale As String, collectionId As String, newName As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/standardcollections/update/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&collectionId=" & Uri.EscapeDataString(If(collectionId, "")) & "&newName=" & Uri.EscapeDataString(If(newName, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' Reached when callRESTfunction returns an empty string for the URL built above. For
            ' example, collectionId "42" and newName "A&B" go out as
            ' collectionId=42&newName=A%26B, and a Nothing token becomes "token=" with no value.
            RaiseEvent updateCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' resultObject below is typed Object, so the Return and the RaiseEvent convert it to
        ' basicResponse at run time rather than at compile time.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent updateCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' newName is handed over unescaped; escaping happens inside updateCollection once it runs on
    ''' the new thread.
    ''' </summary>
    Public Sub updateCollection_async(token As String, deviceId As String, locale As String, collectionId As String, newName As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() updateCollection(token, deviceId, locale, collectionId, newName, largeRequest), Sub() RaiseEvent updateCollectionDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' addFilesToCollection: Add files to a collection
    Public Function addFilesToCollection(collectionIdsSeparatedByComma As String, token As String, deviceId As String, locale As String, userId As String, companyId As String, fileIdsSeparatedByComma As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/standardcollections/files/" & collectionIdsSeparatedByComma & "/add/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&userId=" & Uri.EscapeDataString(If(userId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", fileIdsSeparatedByComma, Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' The file ids travel as the request body, the third argument to callRESTfunction,
            ' rather than in the query. The collection ids sit in the path: "7,9" yields
            ' standardcollections/files/7,9/add/?token=..., appended directly to http.baseURL,
            ' which must therefore end in a separator.
            RaiseEvent addFilesToCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' Only this method and removeFilesFromCollection pass a non-empty body argument. The reply
        ' is still parsed the same way into a basicResponse.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent addFilesToCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' collectionIdsSeparatedByComma enters the URL path without Uri.EscapeDataString, so it must
    ''' already hold characters valid in a path. A Nothing value leaves an empty segment, giving
    ''' files//add/.
    ''' </summary>
    Public Sub addFilesToCollection_async(collectionIdsSeparatedByComma As String, token As String, deviceId As String, locale As String, userId As String, companyId As String, fileIdsSeparatedByComma As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addFilesToCollection(collectionIdsSeparatedByComma, token, deviceId, locale, userId, companyId, fileIdsSeparatedByComma, largeRequest), Sub() RaiseEvent addFilesToCollectionDidFinish(Nothing)))
        ' Starting the thread is the last step, so the captured arguments, including the
        ' comma-separated file list for the body, are fixed before the request begins.
        asyncThread.Start()

    End Sub

    ' removeFilesFromCollection: Remove files from a collection
    Public Function removeFilesFromCollection(collectionId As String, token As String, deviceId As String, locale As String, userId As String, companyId As String, fileIdsSeparatedByComma As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/standardcollections/files/" & collectionId & "/remove/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&userId=" & Uri.EscapeDataString(If(userId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", fileIdsSeparatedByComma, Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' removeFilesFromCollection takes a single collectionId in the path, unlike the comma
            ' list accepted by addFilesToCollection. The file ids again go in the body.
            RaiseEvent removeFilesFromCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent removeFilesFromCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' As with the other _async forms, nothing is returned, and an exception on the worker thread
    ''' surfaces only as removeFilesFromCollectionDidFinish(Nothing).
    ''' </summary>
    Public Sub removeFilesFromCollection_async(collectionId As String, token As String, deviceId As String, locale As String, userId As String, companyId As String, fileIdsSeparatedByComma As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeFilesFromCollection(collectionId, token, deviceId, locale, userId, companyId, fileIdsSeparatedByComma, largeRequest), Sub() RaiseEvent removeFilesFromCollectionDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' getUserCollections: Return user collection list
    Public Function getUserCollections(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, parentCollectionId As String, Optional largeRequest As Boolean = False) As collectionListResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/standardcollections/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&parentCollectionId=" & Uri.EscapeDataString(If(parentCollectionId, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then

            ' companyId and userId form path segments, as in standardcollections/c1/u1/?token=...,
            ' and are not escaped. numberOfResults, offset and parentCollectionId are query
            ' strings sent as given: offset "40" goes out literally as offset=40, with no
            ' arithmetic on paging here.
            RaiseEvent getUserCollectionsDidFinish(Nothing)
            ' This request uses GET with an empty body; for an empty reply the caller gets an
            ' empty collectionListResponse instead of an exception.
            Return New collectionListResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' A list reply must still be a JSON object at the top level to fit this dictionary. A bare
        ' JSON array fails the conversion.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(collectionListResponse), json_dict)

        ' trigger event
        RaiseEvent getUserCollectionsDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Overlapping page requests raise getUserCollectionsDidFinish in completion order. The event
    ''' passes only the parsed response, no request arguments, so a handler cannot match a result to
    ''' its offset from the event itself.
    ''' </summary>
    Public Sub getUserCollections_async(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, parentCollectionId As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUserCollections(companyId, userId, token, deviceId, locale, numberOfResults, offset, parentCollectionId, largeRequest), Sub() RaiseEvent getUserCollectionsDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' getUserCollectionsAndSmartCollections: Return user collection and smart collection list
    Public Function getUserCollectionsAndSmartCollections(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, parentCollectionId As String, Optional largeRequest As Boolean = False) As abstractCollectionListResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/allcollections/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&parentCollectionId=" & Uri.EscapeDataString(If(parentCollectionId, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' Uses the allcollections route with the same path segments and query set as
            ' getUserCollections, but maps the reply to abstractCollectionListResponse.
            RaiseEvent getUserCollectionsAndSmartCollectionsDidFinish(Nothing)
            Return New abstractCollectionListResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(abstractCollectionListResponse), json_dict)

        ' trigger event
        RaiseEvent getUserCollectionsAndSmartCollectionsDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Parameter order matches getUserCollections_async, so a caller can switch between the two
    ''' listings by changing only the method name and the event it handles.
    ''' </summary>
    Public Sub getUserCollectionsAndSmartCollections_async(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, parentCollectionId As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUserCollectionsAndSmartCollections(companyId, userId, token, deviceId, locale, numberOfResults, offset, parentCollectionId, largeRequest), Sub() RaiseEvent getUserCollectionsAndSmartCollectionsDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' getFilesFromCollection: Return file/folder list from collection
    Public Function getFilesFromCollection(collectionId As String, companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, Optional largeRequest As Boolean = False) As metadataListResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/standardcollections/content/" & collectionId & "/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' The path carries three unescaped segments in the order collection, company, user:
            ' collectionId "5", companyId "c1" and userId "u1" give
            ' standardcollections/content/5/c1/u1/?token=...
            RaiseEvent getFilesFromCollectionDidFinish(Nothing)
            Return New metadataListResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' The dictionary is mapped to metadataListResponse, the same type
        ' getFilesFromSmartCollection uses, so one handler shape can serve both content listings.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(metadataListResponse), json_dict)

        ' trigger event
        RaiseEvent getFilesFromCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Note the argument order: collectionId comes first here, while the listing methods start with
    ''' companyId.
    ''' </summary>
    Public Sub getFilesFromCollection_async(collectionId As String, companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getFilesFromCollection(collectionId, companyId, userId, token, deviceId, locale, numberOfResults, offset, largeRequest), Sub() RaiseEvent getFilesFromCollectionDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' searchCollection: Search collections
    Public Function searchCollection(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, searchStr As String, Optional largeRequest As Boolean = False) As abstractCollectionListResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/allcollections/search/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&searchStr=" & Uri.EscapeDataString(If(searchStr, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' searchStr is escaped like the other query values, so "red cat" goes out as
            ' searchStr=red%20cat, and Nothing becomes an empty searchStr=.
            RaiseEvent searchCollectionDidFinish(Nothing)
            Return New abstractCollectionListResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' Search results share the abstract list type with getUserCollectionsAndSmartCollections,
        ' so the same mapping applies to both.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(abstractCollectionListResponse), json_dict)

        ' trigger event
        RaiseEvent searchCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Rapid searches, such as one per keystroke, each start their own thread. Their events may
    ''' arrive out of order, with an older query's results after a newer one's.
    ''' </summary>
    Public Sub searchCollection_async(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, searchStr As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() searchCollection(companyId, userId, token, deviceId, locale, numberOfResults, offset, searchStr, largeRequest), Sub() RaiseEvent searchCollectionDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' getUserSmartCollections: Return user smart collection list
    Public Function getUserSmartCollections(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, parentCollectionId As String, Optional largeRequest As Boolean = False) As smartCollectionListResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/smartcollections/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "&parentCollectionId=" & Uri.EscapeDataString(If(parentCollectionId, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' Targets the smartcollections route with the same parameters, in the same order, as
            ' getUserCollections, and maps the reply to smartCollectionListResponse.
            RaiseEvent getUserSmartCollectionsDidFinish(Nothing)
            Return New smartCollectionListResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(smartCollectionListResponse), json_dict)

        ' trigger event
        RaiseEvent getUserSmartCollectionsDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Fire-and-forget twin of getUserSmartCollections; the result is available only through
    ''' getUserSmartCollectionsDidFinish.
    ''' </summary>
    Public Sub getUserSmartCollections_async(companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, parentCollectionId As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getUserSmartCollections(companyId, userId, token, deviceId, locale, numberOfResults, offset, parentCollectionId, largeRequest), Sub() RaiseEvent getUserSmartCollectionsDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' addSmartCollection: Add a smart collection
    Public Function addSmartCollection(token As String, deviceId As String, locale As String, name As String, userId As String, companyId As String, collectionConditions As String, parentCollectionId As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/smartcollections/add/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&userId=" & Uri.EscapeDataString(If(userId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "&collectionConditions=" & Uri.EscapeDataString(If(collectionConditions, "")) & "&parentCollectionId=" & Uri.EscapeDataString(If(parentCollectionId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' collectionConditions goes in the query string, escaped, not in the body. The code
            ' does not check its format and passes it through as given.
            RaiseEvent addSmartCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' The reply to a smart-collection add is mapped to basicResponse, the same type as a
        ' standard add.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent addSmartCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Captures collectionConditions along with the other arguments, so a large conditions string
    ''' is held by the lambda until the thread finishes.
    ''' </summary>
    Public Sub addSmartCollection_async(token As String, deviceId As String, locale As String, name As String, userId As String, companyId As String, collectionConditions As String, parentCollectionId As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() addSmartCollection(token, deviceId, locale, name, userId, companyId, collectionConditions, parentCollectionId, largeRequest), Sub() RaiseEvent addSmartCollectionDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' removeSmartCollection: Remove a smart collection
    Public Function removeSmartCollection(token As String, deviceId As String, locale As String, collectionId As String, userId As String, companyId As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/smartcollections/remove/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&collectionId=" & Uri.EscapeDataString(If(collectionId, "")) & "&userId=" & Uri.EscapeDataString(If(userId, "")) & "&companyId=" & Uri.EscapeDataString(If(companyId, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' Mirrors removeCollection on the smartcollections route, with the same query
            ' parameters and the same empty-reply handling.
            RaiseEvent removeSmartCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent removeSmartCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Each call starts a separate thread whose only output is removeSmartCollectionDidFinish.
    ''' </summary>
    Public Sub removeSmartCollection_async(token As String, deviceId As String, locale As String, collectionId As String, userId As String, companyId As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() removeSmartCollection(token, deviceId, locale, collectionId, userId, companyId, largeRequest), Sub() RaiseEvent removeSmartCollectionDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' updateSmartCollection: Update a smart collection
    Public Function updateSmartCollection(token As String, deviceId As String, locale As String, collectionId As String, newName As String, collectionConditions As String, Optional largeRequest As Boolean = False) As basicResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/smartcollections/update/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&collectionId=" & Uri.EscapeDataString(If(collectionId, "")) & "&newName=" & Uri.EscapeDataString(If(newName, "")) & "&collectionConditions=" & Uri.EscapeDataString(If(collectionConditions, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' newName and collectionConditions are both sent; a Nothing in either becomes an empty
            ' parameter such as newName= rather than being left out of the URL.
            RaiseEvent updateSmartCollectionDidFinish(Nothing)
            Return New basicResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' As elsewhere, a malformed reply throws here before the event is raised, so on the
        ' synchronous path the caller sees the exception and handlers see nothing.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(basicResponse), json_dict)

        ' trigger event
        RaiseEvent updateSmartCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Passes collectionConditions and newName unchanged to updateSmartCollection, which escapes
    ''' them when building the URL on the new thread.
    ''' </summary>
    Public Sub updateSmartCollection_async(token As String, deviceId As String, locale As String, collectionId As String, newName As String, collectionConditions As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() updateSmartCollection(token, deviceId, locale, collectionId, newName, collectionConditions, largeRequest), Sub() RaiseEvent updateSmartCollectionDidFinish(Nothing)))
        asyncThread.Start()

    End Sub

    ' getFilesFromSmartCollection: Return file/folder list from smart collection
    Public Function getFilesFromSmartCollection(collectionId As String, companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, Optional largeRequest As Boolean = False) As metadataListResponse

        ' proceed to call REST API
        Dim resultString As String = http.callRESTfunction(http.baseURL & "collections/smartcollections/content/" & collectionId & "/" & companyId & "/" & userId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&numberOfResults=" & Uri.EscapeDataString(If(numberOfResults, "")) & "&offset=" & Uri.EscapeDataString(If(offset, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        ' check if empty 
        If resultString = "" Then
            ' Same three-segment content path as getFilesFromCollection, but under
            ' smartcollections: collectionId "5", companyId "c1" and userId "u1" give
            ' smartcollections/content/5/c1/u1/?token=...
            RaiseEvent getFilesFromSmartCollectionDidFinish(Nothing)
            Return New metadataListResponse
        End If

        ' pass json string to dictionary
        Dim serializer As New JavaScriptSerializer()
        serializer.MaxJsonLength = Int32.MaxValue - 3
        ' The parsed dictionary is mapped to metadataListResponse, then the event is raised and
        ' the same object returned.
        Dim json_dict As Dictionary(Of String, Object) = serializer.DeserializeObject(resultString)

        ' proceed to deserialization
        Dim resultObject As Object = http.deserializeDictionary(GetType(metadataListResponse), json_dict)

        ' trigger event
        RaiseEvent getFilesFromSmartCollectionDidFinish(resultObject)

        ' return deserialized object
        Return resultObject

    End Function
    ''' <summary>
    ''' Last of the _async wrappers: a new thread runs getFilesFromSmartCollection through
    ''' Model.http.runAsyncCall, with getFilesFromSmartCollectionDidFinish(Nothing) as its failure
    ''' action.
    ''' </summary>
    Public Sub getFilesFromSmartCollection_async(collectionId As String, companyId As String, userId As String, token As String, deviceId As String, locale As String, numberOfResults As String, offset As String, Optional largeRequest As Boolean = False)

        ' create thread
        Dim asyncThread As New Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getFilesFromSmartCollection(collectionId, companyId, userId, token, deviceId, locale, numberOfResults, offset, largeRequest), Sub() RaiseEvent getFilesFromSmartCollectionDidFinish(Nothing)))
        ' Returns without waiting; the started thread alone delivers the result by raising
        ' getFilesFromSmartCollectionDidFinish.
        asyncThread.Start()

    End Sub

End Class
End Namespace
