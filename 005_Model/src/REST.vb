Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Name and value pair; callRESTfunction adds each one it receives to the request as a header
''' through Headers.Add.
''' </summary>
Public Class postInfo
    Private _name As String

    Public Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Private _value As String

    Public Property value As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property
End Class


Public Class http

    Public Shared baseURL As String = "https://rest-service.example/API ETFirmas/"


    ''' <summary>
    ''' Builds an instance of resultType from a parsed key/value tree in which arrays are Object()
    ''' and objects are Dictionary(Of String, Object), setting each property named by a key through
    ''' late-bound CallByName. The type is created with Activator.CreateInstance(type, True), so a
    ''' non-public parameterless constructor is enough. Every key with a non-null value must match a
    ''' property on the target; otherwise GetProperty returns Nothing or CallByName throws, and the
    ''' exception leaves this method.
    ''' </summary>
    Public Shared Function deserializeDictionary(ByVal resultType As Type, ByVal dict As Dictionary(Of String, Object)) As Object
        Dim obj = Activator.CreateInstance(resultType, True)
        For Each key In dict.Keys
            If dict(key) IsNot Nothing Then
                ' An array value fills a collection property. The collection is created from the
                ' property's declared type, which needs a parameterless constructor and an Add
                ' method reachable by late binding.
                If dict(key).GetType Is GetType(Object()) Then 'nesting: list of custom objects 
                    Dim list = Activator.CreateInstance(resultType.GetProperty(key).PropertyType, True)
                    Try
                        ' Each element is cast to a dictionary and deserialized recursively. An
                        ' element that is not a dictionary, such as a string or a number, makes
                        ' the cast throw, and the Catch then adds the raw elements instead.
                        For Each item As Dictionary(Of String, Object) In dict(key)
                            ' GetGenericArguments(0) takes the element type from the declared
                            ' collection type, so for a List(Of T) property each dictionary
                            ' becomes a T.
                            Dim resultobj = deserializeDictionary(resultType.GetProperty(key).PropertyType.GetGenericArguments(0), item)
                            list.Add(resultobj)
                        Next
                        CallByName(obj, key, CallType.Set, list)
                    Catch ex As Exception
                        For Each item In dict(key)
                            list.Add(item)
                        Next
                        CallByName(obj, key, CallType.Set, list)
                    End Try
                ElseIf dict(key).GetType Is GetType(Dictionary(Of String, Object)) Then 'nesting: custom object
                    Dim resultobj = Activator.CreateInstance(resultType.GetProperty(key).PropertyType, True)
                    Dim nested As Dictionary(Of String, Object) = dict(key)
                    For Each nestedKey In nested.Keys
                        If nested(nestedKey) IsNot Nothing Then
                            If nested(nestedKey).GetType Is GetType(Object()) Then 'extra nesting: list
                                ' objToList recurses through deserializeDictionary for its
                                ' dictionary elements, so objects inside lists are filled at any
                                ' depth, unlike the hand-written levels here.
                                CallByName(resultobj, nestedKey, CallType.Set, objToList(nested(nestedKey), resultobj.GetType, nestedKey))
                            ElseIf nested(nestedKey).GetType Is GetType(Dictionary(Of String, Object)) Then 'extra nesting: customer object
                                Dim moreResultObj = Activator.CreateInstance(resultobj.GetType.GetProperty(nestedKey).PropertyType, True)
                                Dim moreNested As Dictionary(Of String, Object) = nested(nestedKey)
                                For Each moreNestedKey In moreNested.Keys
                                    If moreNested(moreNestedKey) IsNot Nothing Then
                                        If moreNested(moreNestedKey).GetType Is GetType(Object()) Then 'extra extra nesting: list
                                            CallByName(moreResultObj, moreNestedKey, CallType.Set, objToList(moreNested(moreNestedKey), moreResultObj.GetType, moreNestedKey))
                                        ElseIf moreNested(moreNestedKey).GetType Is GetType(Dictionary(Of String, Object)) Then 'extra extra nesting: custom object
                                            Dim moreMoreResultObj = Activator.CreateInstance(moreResultObj.GetType.GetProperty(moreNestedKey).PropertyType, True)
                                            Dim moreMoreNested As Dictionary(Of String, Object) = moreNested(moreNestedKey)
                                            For Each moreMoreNestedKey In moreMoreNested.Keys
                                                If moreMoreNested(moreMoreNestedKey) IsNot Nothing Then
                                                    If moreMoreNested(moreMoreNestedKey).GetType Is GetType(Object()) Then 'extra extra nesting: list
                                                        CallByName(moreMoreResultObj, moreMoreNestedKey, CallType.Set, objToList(moreMoreNested(moreMoreNestedKey), moreMoreResultObj.GetType, moreMoreNestedKey))
                                                    ElseIf moreMoreNested(moreMoreNestedKey).GetType Is GetType(Dictionary(Of String, Object)) Then 'extra extra nesting: custom object
                                                        Dim moreMoreMoreResultObj = Activator.CreateInstance(moreMoreResultObj.GetType.GetProperty(moreMoreNestedKey).PropertyType, True)
                                                        Dim moreMoreMoreNested As Dictionary(Of String, Object) = moreMoreNested(moreMoreNestedKey)
                                                        For Each moreMoreMoreNestedKey In moreMoreMoreNested.Keys
                                                            If moreMoreMoreNested(moreMoreMoreNestedKey) IsNot Nothing Then
                                                                If moreMoreMoreNested(moreMoreMoreNestedKey).GetType Is GetType(Object()) Then 'extra extra nesting: list
                                                                    CallByName(moreMoreMoreResultObj, moreMoreMoreNestedKey, CallType.Set, objToList(moreMoreMoreNested(moreMoreMoreNestedKey), moreMoreMoreResultObj.GetType, moreMoreMoreNestedKey))
                                                                ElseIf moreMoreMoreNested(moreMoreMoreNestedKey).GetType Is GetType(Dictionary(Of String, Object)) Then 'extra extra nesting: custom object
                                                                    Dim moreMoreMoreMoreResultObj = Activator.CreateInstance(moreMoreMoreResultObj.GetType.GetProperty(moreMoreMoreNestedKey).PropertyType, True)
                                                                    Dim moreMoreMoreMoreNested As Dictionary(Of String, Object) = moreMoreMoreNested(moreMoreMoreNestedKey)
                                                                    For Each moreMoreMoreMoreNestedKey In moreMoreMoreMoreNested.Keys
                                                                        If moreMoreMoreMoreNested(moreMoreMoreMoreNestedKey) IsNot Nothing Then
                                                                            If moreMoreMoreMoreNested(moreMoreMoreMoreNestedKey).GetType Is GetType(Object()) Then
                                                                                CallByName(moreMoreMoreMoreResultObj, moreMoreMoreMoreNestedKey, CallType.Set, objToList(moreMoreMoreMoreNested(moreMoreMoreMoreNestedKey), moreMoreMoreMoreResultObj.GetType, moreMoreMoreMoreNestedKey))
                                                                            ElseIf moreMoreMoreMoreNested(moreMoreMoreMoreNestedKey).GetType Is GetType(Dictionary(Of String, Object)) Then
                                                                                Dim moreMoreMoreMoreMoreResultObj = Activator.CreateInstance(moreMoreMoreMoreResultObj.GetType.GetProperty(moreMoreMoreMoreNestedKey).PropertyType, True)
                                                                                Dim moreMoreMoreMoreMoreNested As Dictionary(Of String, Object) = moreMoreMoreMoreNested(moreMoreMoreMoreNestedKey)
                                                                                For Each moreMoreMoreMoreMoreNestedKey In moreMoreMoreMoreMoreNested.Keys
                                                                                    If moreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreNestedKey) IsNot Nothing Then
                                                                                        If moreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreNestedKey).GetType Is GetType(Object()) Then
                                                                                            CallByName(moreMoreMoreMoreMoreResultObj, moreMoreMoreMoreMoreNestedKey, CallType.Set, objToList(moreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreNestedKey), moreMoreMoreMoreMoreResultObj.GetType, moreMoreMoreMoreMoreNestedKey))
                                                                                        ElseIf moreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreNestedKey).GetType Is GetType(Dictionary(Of String, Object)) Then
                                                                                            Dim moreMoreMoreMoreMoreMoreResultObj = Activator.CreateInstance(moreMoreMoreMoreMoreResultObj.GetType.GetProperty(moreMoreMoreMoreMoreNestedKey).PropertyType, True)
                                                                                            Dim moreMoreMoreMoreMoreMoreNested As Dictionary(Of String, Object) = moreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreNestedKey)
                                                                                            ' At this innermost level only arrays and plain
                                                                                            ' values are assigned. A value that is itself an
                                                                                            ' object falls into the empty ElseIf, and its
                                                                                            ' property keeps whatever the constructor gave it.
                                                                                            For Each moreMoreMoreMoreMoreMoreNestedKey In moreMoreMoreMoreMoreMoreNested.Keys
                                                                                                If moreMoreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreMoreNestedKey) IsNot Nothing Then
                                                                                                    If moreMoreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreMoreNestedKey).GetType Is GetType(Object()) Then
                                                                                                        CallByName(moreMoreMoreMoreMoreMoreResultObj, moreMoreMoreMoreMoreMoreNestedKey, CallType.Set, objToList(moreMoreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreMoreNestedKey), moreMoreMoreMoreMoreMoreResultObj.GetType, moreMoreMoreMoreMoreMoreNestedKey))
                                                                                                    ElseIf moreMoreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreMoreNestedKey).GetType Is GetType(Dictionary(Of String, Object)) Then
                                                                                                        'done playing. Just do the basics from now.
                                                                                                    Else
                                                                                                        CallByName(moreMoreMoreMoreMoreMoreResultObj, moreMoreMoreMoreMoreMoreNestedKey, CallType.Set, moreMoreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreMoreNestedKey))

                                                                                                    End If
                                                                                                End If
                                                                                            Next
                                                                                            ' Each level attaches its child object to the parent
                                                                                            ' only after the child's loop has finished, so the
                                                                                            ' child is fully filled when it is set; the same
                                                                                            ' order holds at every level above.
                                                                                            CallByName(moreMoreMoreMoreMoreResultObj, moreMoreMoreMoreMoreNestedKey, CallType.Set, moreMoreMoreMoreMoreMoreResultObj)

                                                                                        Else
                                                                                            CallByName(moreMoreMoreMoreMoreResultObj, moreMoreMoreMoreMoreNestedKey, CallType.Set, moreMoreMoreMoreMoreNested(moreMoreMoreMoreMoreNestedKey))

                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                                CallByName(moreMoreMoreMoreResultObj, moreMoreMoreMoreNestedKey, CallType.Set, moreMoreMoreMoreMoreResultObj)

                                                                            Else
                                                                                CallByName(moreMoreMoreMoreResultObj, moreMoreMoreMoreNestedKey, CallType.Set, moreMoreMoreMoreNested(moreMoreMoreMoreNestedKey))

                                                                            End If
                                                                        End If
                                                                    Next
                                                                    CallByName(moreMoreMoreResultObj, moreMoreMoreNestedKey, CallType.Set, moreMoreMoreMoreResultObj)

                                                                Else
                                                                    CallByName(moreMoreMoreResultObj, moreMoreMoreNestedKey, CallType.Set, moreMoreMoreNested(moreMoreMoreNestedKey))

                                                                End If
                                                            End If
                                                        Next
                                                        CallByName(moreMoreResultObj, moreMoreNestedKey, CallType.Set, moreMoreMoreResultObj)

                                                    Else
                                                        CallByName(moreMoreResultObj, moreMoreNestedKey, CallType.Set, moreMoreNested(moreMoreNestedKey))

                                                    End If
                                                End If
                                            Next
                                            CallByName(moreResultObj, moreNestedKey, CallType.Set, moreMoreResultObj)

                                        Else
                                            CallByName(moreResultObj, moreNestedKey, CallType.Set, moreNested(moreNestedKey))

                                        End If
                                    End If
                                Next
                                CallByName(resultobj, nestedKey, CallType.Set, moreResultObj)

                            Else
                                CallByName(resultobj, nestedKey, CallType.Set, nested(nestedKey))

                            End If
                        End If
                    Next
                    ' The top-level nested object is set on obj only once all of its own keys have
                    ' been processed.
                    CallByName(obj, key, CallType.Set, resultobj)
                Else
                    ' Only plain values at the top level drop one leading underscore from the key,
                    ' so "_id" sets the property "id". Nested levels, arrays and objects use the
                    ' key exactly as given.
                    Dim name As String = key
                    If key.StartsWith("_") Then name = name.Substring(1)
                    CallByName(obj, name, CallType.Set, dict(key))
                End If
            Else
                ' For a null value the property is set to an empty string. Where that assignment
                ' fails, the error is swallowed and the property keeps its default.
                Try
                    CallByName(obj, key, CallType.Set, "")
                Catch ex As Exception

                End Try

            End If
        Next

        Return obj
    End Function

    ''' <summary>
    ''' Creates an instance of the declared type of resultType's propertyName property and fills it
    ''' from value, which must be enumerable. Dictionary items are deserialized into the property's
    ''' first generic argument, and other items are passed to the late-bound Add unchanged. For a
    ''' List(Of String) property with items "x" and "y", the result holds "x" and "y".
    ''' </summary>
    Public Shared Function objToList(ByVal value As Object, ByVal resultType As Type, ByVal propertyName As String) As Object
        Dim results = Activator.CreateInstance(resultType.GetProperty(propertyName).PropertyType, True)
        For Each item In value
            If item.GetType Is GetType(Dictionary(Of String, Object)) Then
                results.add(deserializeDictionary(resultType.GetProperty(propertyName).PropertyType.GetGenericArguments(0), item))
            Else
                results.add(item)

            End If
        Next
        Return results
    End Function
    ''' <summary>
    ''' The bytes that url answers with, as a stream; Nothing when the request fails. A large request
    ''' waits for the answer as long as callRESTfunction's does.
    ''' </summary>
    Public Shared Function downloadStream(ByVal url As String, Optional largeRequest As Boolean = False) As Stream
        Try
            Dim request As WebRequest = WebRequest.Create(url)
            ' The timeout sits just under Integer.MaxValue milliseconds, about 24.8 days, so in
            ' practice the request waits without limit.
            If largeRequest Then request.Timeout = Integer.MaxValue - 3
            ' The body is copied into a MemoryStream so the returned stream stays readable after
            ' the Using block disposes the response and its network stream.
            Using response = request.GetResponse(), body = response.GetResponseStream()
                Dim bytes As New MemoryStream
                body.CopyTo(bytes)
                ' After CopyTo the position is at the end, so rewinding to 0 lets the caller read
                ' from the first byte.
                bytes.Position = 0
                Return bytes
            End Using
        Catch ex As Exception
            ' An HTTP error can arrive as a WebException that carries a response, and closing that
            ' response frees the connection. Other exception types give Nothing through TryCast,
            ' and the null-conditional chain then does nothing.
            TryCast(ex, WebException)?.Response?.Close()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs an _async sub's call on its worker thread. Nothing above a worker thread catches what the
    ''' call throws (a reply that is not a JSON object), so failed runs instead: it raises the call's
    ''' DidFinish event with Nothing, as an empty reply does.
    ''' </summary>
    Public Shared Sub runAsyncCall(ByVal serviceCall As Action, ByVal failed As Action)
        Try
            serviceCall()
        Catch ex As Exception
            ' Any exception type lands here, not only a parsing failure, and failed runs on the
            ' same thread that ran serviceCall.
            failed()
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so one counter serves every call in the process. callRESTfunction resets it to 0 on
    ''' a first attempt and adds 1 on each retry it makes itself.
    ''' </summary>
    Public Shared Property callRestFunctionIterations As Integer = 0

    ''' <summary>
    ''' Sends one request to restPath with the given verb, optional form body and headers, and
    ''' returns the whole reply body as one string, or an empty string on any failure. A failed
    ''' GetResponse is retried once through a recursive call, and tryNumber and
    ''' resetcallRestFunctionIterations tell that call it is a retry.
    ''' </summary>
    Public Shared Function callRESTfunction(ByVal restPath As String, ByVal verb As String, Optional postString As String = "", Optional headerData() As postInfo = Nothing, Optional resetcallRestFunctionIterations As Boolean = True, Optional tryNumber As Integer = 0, Optional largeRequest As Boolean = False) As String
        Try
            ' SecurityProtocol is process-wide, so setting TLS 1.2 here also governs later
            ' requests from downloadStream and from anywhere else in the process.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            If resetcallRestFunctionIterations Then callRestFunctionIterations = 0 Else callRestFunctionIterations += 1

            ' With the single built-in retry the counter reaches at most 1, so this limit only
            ' applies when a caller itself passes False over several calls. The exception is
            ' caught by the outer Catch, which turns it into an empty string.
            If callRestFunctionIterations > 3 Then Throw New Exception("Tiempo de respuesta excedido.")

            Dim request As WebRequest = WebRequest.Create(restPath)
            ' Timeouts are in milliseconds, so 30000 is 30 seconds. Large requests, and any path
            ' containing "notifications" in any letter case, effectively never time out.
            If largeRequest Then
                request.Timeout = Integer.MaxValue - 3
            Else
                request.Timeout = 30000 'timeout 30 seconds
                If restPath.ToLower.Contains("notifications") Then request.Timeout = Integer.MaxValue - 3
            End If

            request.Method = verb
            ' A request without a body still declares a length of zero; the block below replaces
            ' it with the real byte count.
            request.ContentLength = 0

            If headerData IsNot Nothing Then
                For Each item In headerData
                    ' Headers.Add rejects names that WebRequest reserves for its own properties,
                    ' such as Content-Type. That exception reaches the outer Catch, and the call
                    ' returns an empty string.
                    request.Headers.Add(item.name, item.value)
                Next
            End If


            ' A non-empty body is sent form-encoded and lifts the timeout even when largeRequest
            ' is False.
            If postString <> "" Then
                request.ContentType = "application/x-www-form-urlencoded"
                request.Timeout = Integer.MaxValue - 3
                Dim encoding As New UTF8Encoding
                Dim byteArray As Byte() = encoding.GetBytes(postString)
                ' ContentLength is the UTF-8 byte count, not the character count: "a=é" has 3
                ' characters but 4 bytes.
                request.ContentLength = byteArray.Length
                Dim newStream As Stream = request.GetRequestStream()
                newStream.Write(byteArray, 0, byteArray.Length)
            End If

            Dim requestStream As Stream
            Try
                ' GetResponse throws for connection errors and also for HTTP error statuses, which
                ' arrive as a WebException.
                requestStream = request.GetResponse.GetResponseStream
            Catch ex As Exception
                Console.Write(ex.Message)
                TryCast(ex, WebException)?.Response?.Close()
                ' The first failure calls this method again with tryNumber 1, and the body is
                ' posted again. If that attempt also fails it returns "" at once, so a request is
                ' sent at most twice.
                If tryNumber > 0 Then Return ""
                Return callRESTfunction(restPath, verb, postString, headerData, False, tryNumber + 1, largeRequest)
            End Try

            Dim readStream As New StreamReader(requestStream)
            Dim response As String = ""
            Dim rtn As String = ""
            Try
                ' ReadLine strips line breaks and the parts are joined with nothing between them,
                ' so a body of "a", a newline and "b" comes back as "ab". The loop ends when
                ' ReadLine returns Nothing at the end of the stream.
                Do Until response Is Nothing
                    response = readStream.ReadLine
                    If Not response Is Nothing Then rtn = rtn & response
                Loop
            Finally
                ' Closing in Finally releases the reader and the response stream even if a read
                ' throws.
                readStream.Close()
                requestStream.Close()
            End Try

            Return rtn
        Catch ex As Exception
            ' Every failure in this method ends here, the iteration limit included, so callers get
            ' "" both for an error and for an empty reply.
            Return ""
        End Try
    End Function

End Class
