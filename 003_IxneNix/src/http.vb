' Fetches text from a web service and turns already-parsed data into typed objects.
' callRESTfunction sends one request with optional headers and a form-encoded body, retries once
' if the response fails, and returns the body as a single string, with an empty string for every
' failure. deserializeDictionary creates an object of a given type and sets its properties from a
' string-keyed dictionary through late-bound property sets. It descends into nested dictionaries
' itself and hands arrays below the top level to objToList, which calls back into
' deserializeDictionary for dictionary elements. callRESTfunction keeps a shared counter that caps
' how many chained calls can run without a reset.
Option Explicit On

Imports System.Net
Imports System.IO
Public Class http
    ''' <summary>
    ''' Root address kept for callers; callRESTfunction uses the restPath it is given as the full
    ''' address and does not add this to it.
    ''' </summary>
    Public Shared baseURL As String = "https://service.example/API/"

    ''' <summary>
    ''' Builds an instance of resultType and fills its properties from dict, matching each key to a
    ''' property name. Arrays become list properties and nested dictionaries become nested objects,
    ''' written out level by level. A key that cannot be set is skipped, at whatever level it is
    ''' nested, because each level's loop catches its own per-key failures.
    ''' </summary>
    Public Shared Function deserializeDictionary(ByVal resultType As Type, dict As Dictionary(Of String, Object)) As Object

        ' Passing True lets a type whose parameterless constructor is not public still be created.
        ' A type with no parameterless constructor throws here, outside the per-key Try, so the
        ' exception reaches the caller.
        Dim ob As Object = Activator.CreateInstance(resultType, True)

        For Each key As String In dict.Keys

            Try

                If dict(key) IsNot Nothing Then

                    ' The test is on the exact runtime type, so only an Object() array takes the
                    ' list path; a String() or an existing list falls through to the plain-value
                    ' branch and is assigned as it is.
                    If dict(key).GetType = GetType(Object()) Then

                        ' GetProperty matches the key case-sensitively and returns Nothing for an
                        ' unknown name, so a missing or differently cased property throws on
                        ' PropertyType and the whole key is skipped. The property type must be
                        ' creatable and expose an Add method.
                        Dim toListObject As Object = Activator.CreateInstance(resultType.GetProperty(key).PropertyType, True)

                        Try

                            ' Each element is first read as a dictionary and built into the list's
                            ' element type. For an array of plain values the first element fails
                            ' the cast before anything is added, and the Catch below takes over.
                            For Each item As Dictionary(Of String, Object) In dict(key)

                                ' The element type is the property type's first generic argument,
                                ' so a List(Of Order) property yields Order objects.
                                Dim toAddObject As Object = deserializeDictionary(resultType.GetProperty(key).PropertyType.GetGenericArguments()(0), item)

                                toListObject.Add(toAddObject)

                            Next

                            CallByName(ob, key, CallType.Set, toListObject)

                        Catch ex As Exception

                            ' Adds each element unchanged, covering arrays of numbers or strings.
                            For Each item As Object In dict(key)

                                toListObject.Add(item)

                            Next

                            CallByName(ob, key, CallType.Set, toListObject)

                        End Try

                    ElseIf dict(key).GetType = GetType(Dictionary(Of String, Object)) Then

                        ' Builds the nested object for this key; the loops below repeat the same
                        ' steps one level deeper each time.
                        Dim toAddObject As Object = Activator.CreateInstance(resultType.GetProperty(key).PropertyType, True)
                        Dim objectDictionary As Dictionary(Of String, Object) = dict(key)

                        ' Nested levels differ from the top level in three ways. A Nothing value
                        ' is skipped rather than set to an empty string, and a leading underscore
                        ' is not removed from the key. Arrays go through objToList, whose
                        ' dictionary elements start the depth over again.
                        For Each objectKey As String In objectDictionary.Keys
                            Try

                                If objectDictionary(objectKey) IsNot Nothing Then

                                    If objectDictionary(objectKey).GetType = GetType(Object()) Then

                                        'call list function

                                        CallByName(toAddObject, objectKey, CallType.Set, objToList(objectDictionary(objectKey), toAddObject.GetType, objectKey))

                                    ElseIf objectDictionary(objectKey).GetType = GetType(Dictionary(Of String, Object)) Then

                                        ' Same steps as the enclosing level, applied to the
                                        ' property's own type; the digits 2 to 5 in the names
                                        ' track the depth.
                                        Dim toAddObject2 As Object = Activator.CreateInstance(toAddObject.GetType().GetProperty(objectKey).PropertyType, True)
                                        Dim objectDictionary2 As Dictionary(Of String, Object) = objectDictionary(objectKey)

                                        For Each objectKey2 As String In objectDictionary2.Keys
                                        Try

                                                If objectDictionary2(objectKey2) IsNot Nothing Then

                                                    If objectDictionary2(objectKey2).GetType = GetType(Object()) Then

                                                        'call list function

                                                        CallByName(toAddObject2, objectKey2, CallType.Set, objToList(objectDictionary2(objectKey2), toAddObject2.GetType, objectKey2))

                                                    ElseIf objectDictionary2(objectKey2).GetType = GetType(Dictionary(Of String, Object)) Then

                                                        Dim toAddObject3 As Object = Activator.CreateInstance(toAddObject2.GetType().GetProperty(objectKey2).PropertyType, True)
                                                        Dim objectDictionary3 As Dictionary(Of String, Object) = objectDictionary2(objectKey2)

                                                        For Each objectKey3 As String In objectDictionary3.Keys
                                                    Try

                                                                If objectDictionary3(objectKey3) IsNot Nothing Then

                                                                    If objectDictionary3(objectKey3).GetType = GetType(Object()) Then

                                                                        'call list function

                                                                        CallByName(toAddObject3, objectKey3, CallType.Set, objToList(objectDictionary3(objectKey3), toAddObject3.GetType, objectKey3))

                                                                    ElseIf objectDictionary3(objectKey3).GetType = GetType(Dictionary(Of String, Object)) Then

                                                                        Dim toAddObject4 As Object = Activator.CreateInstance(toAddObject3.GetType().GetProperty(objectKey3).PropertyType, True)
                                                                        Dim objectDictionary4 As Dictionary(Of String, Object) = objectDictionary3(objectKey3)

                                                                        For Each objectKey4 As String In objectDictionary4.Keys
                                                                Try

                                                                                If objectDictionary4(objectKey4) IsNot Nothing Then

                                                                                    If objectDictionary4(objectKey4).GetType = GetType(Object()) Then

                                                                                        'call list function

                                                                                        CallByName(toAddObject4, objectKey4, CallType.Set, objToList(objectDictionary4(objectKey4), toAddObject4.GetType, objectKey4))

                                                                                    ElseIf objectDictionary4(objectKey4).GetType = GetType(Dictionary(Of String, Object)) Then

                                                                                        ' Deepest level built, five objects below the
                                                                                        ' result. Inside this loop a dictionary value
                                                                                        ' matches the empty ElseIf, so an object six levels
                                                                                        ' down is never created and its property keeps its
                                                                                        ' default.
                                                                                        Dim toAddObject5 As Object = Activator.CreateInstance(toAddObject4.GetType().GetProperty(objectKey4).PropertyType, True)
                                                                                        Dim objectDictionary5 As Dictionary(Of String, Object) = objectDictionary4(objectKey4)

                                                                                        For Each objectKey5 As String In objectDictionary5.Keys
                                                                            Try

                                                                                                If objectDictionary5(objectKey5) IsNot Nothing Then

                                                                                                    If objectDictionary5(objectKey5).GetType = GetType(Object()) Then

                                                                                                        'call list function

                                                                                                        CallByName(toAddObject5, objectKey5, CallType.Set, objToList(objectDictionary5(objectKey5), toAddObject5.GetType, objectKey5))

                                                                                                    ElseIf objectDictionary5(objectKey5).GetType = GetType(Dictionary(Of String, Object)) Then
                                                                                                    Else
                                                                                                        CallByName(toAddObject5, objectKey5, CallType.Set, objectDictionary5(objectKey5))
                                                                                                    End If

                                                                                                End If

                                                                            Catch ex As Exception
                                                                            End Try
                                                                                        Next

                                                                                        ' A child is attached to its parent only after all
                                                                                        ' of its own keys are tried, so a key that failed
                                                                                        ' inside it leaves just that one property at its
                                                                                        ' default.
                                                                                        CallByName(toAddObject4, objectKey4, CallType.Set, toAddObject5)

                                                                                    Else
                                                                                        CallByName(toAddObject4, objectKey4, CallType.Set, objectDictionary4(objectKey4))
                                                                                    End If

                                                                                End If

                                                                Catch ex As Exception
                                                                End Try
                                                                        Next

                                                                        CallByName(toAddObject3, objectKey3, CallType.Set, toAddObject4)

                                                                    Else
                                                                        CallByName(toAddObject3, objectKey3, CallType.Set, objectDictionary3(objectKey3))
                                                                    End If

                                                                End If

                                                    Catch ex As Exception
                                                    End Try
                                                        Next

                                                        CallByName(toAddObject2, objectKey2, CallType.Set, toAddObject3)

                                                    Else
                                                        CallByName(toAddObject2, objectKey2, CallType.Set, objectDictionary2(objectKey2))
                                                    End If

                                                End If

                                        Catch ex As Exception
                                        End Try
                                        Next

                                        CallByName(toAddObject, objectKey, CallType.Set, toAddObject2)

                                    Else
                                        CallByName(toAddObject, objectKey, CallType.Set, objectDictionary(objectKey))
                                    End If

                                End If

                            Catch ex As Exception
                            End Try
                        Next

                        ' The nested object is set on the result even when every one of its keys
                        ' failed.
                        CallByName(ob, key, CallType.Set, toAddObject)

                    Else

                        ' Only plain values at the top level get underscore handling: a key "_id"
                        ' sets the property id, while the value is still read with the original
                        ' key.
                        Dim key2 As String = key

                        'validation to remove "_" simbol from key name 
                        '(if some property starts with an underscore you need to serialize with "_" ,
                        ', but if you want to set a value to a property that has "_" at the beginning, then you need to remove it, so you can use this object on VB)

                        If key.StartsWith("_") Then
                            ' Removes one character only, so "__x" becomes "_x".
                            key2 = key2.Substring(1)
                        End If

                        CallByName(ob, key2, CallType.Set, dict(key))
                    End If
                Else
                    ' A Nothing value is written as an empty string. A property that cannot take a
                    ' string throws, and this inner Try leaves it at its default.
                    Try
                        CallByName(ob, key, CallType.Set, "")
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
            End Try


        Next

        ' The object is returned even when every key failed, in which case its properties keep
        ' whatever the constructor set.
        Return ob

    End Function

    ''' <summary>
    ''' Creates the list type of property propertyName on resultType and fills it from value,
    ''' deciding per element: dictionaries are built into the list's first generic argument type,
    ''' and other elements are added unchanged. The nested levels of deserializeDictionary call it
    ''' with the parent object's type and the key.
    ''' </summary>
    Public Shared Function objToList(value As Object, resultType As Type, propertyName As String) As Object

        Dim valueList As Object = Activator.CreateInstance(resultType.GetProperty(propertyName).PropertyType, True)

        For Each item In value

            ' A Nothing element makes item.GetType throw. The exception leaves this function, and
            ' in deserializeDictionary the per-key Try then leaves that property unset.
            If item.GetType = GetType(Dictionary(Of String, Object)) Then

                valueList.add(deserializeDictionary(resultType.GetProperty(propertyName).PropertyType.GetGenericArguments()(0), item))

            Else
                valueList.add(item)
            End If

        Next

        Return valueList

    End Function

    ''' <summary>
    ''' Shared by every call in the process rather than kept per request. A call with the default
    ''' flag resets it to 0, and each call that passes False raises it by one.
    ''' </summary>
    Public Shared Property callRestFunctionIterations As Integer = 0
    ''' <summary>
    ''' Returns the response body; an empty string stands both for an empty body and for any
    ''' failure, including the counter limit.
    ''' </summary>
    Public Shared Function callRESTfunction(ByVal restPath As String, verb As String, Optional ByVal postString As String = "", Optional headerData As postInfo() = Nothing, Optional ByVal resetcallRestFunctionIterations As Boolean = True, Optional tryNumber As Integer = 0, Optional largeRequest As Boolean = False) As String

        Try
            ' Adds TLS 1.2 to the protocols already enabled instead of replacing them; the setting
            ' is process-wide and stays for later requests.
            System.Net.ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12

            If resetcallRestFunctionIterations Then
                callRestFunctionIterations = 0
            Else
                callRestFunctionIterations = callRestFunctionIterations + 1
            End If

            ' Example: from 0, four calls passing False take the counter to 1, 2, 3 and 4, and the
            ' fourth throws before any request is made. The internal retry passes False, so by
            ' itself it raises the counter only to 1.
            If callRestFunctionIterations > 3 Then
                ' The outer Catch turns this into an empty-string result, so the message never
                ' reaches the caller.
                Throw New Exception("Tiempo de respuesta excedido.")
            End If

            Dim request As WebRequest = WebRequest.Create(restPath)

            ' Timeout is in milliseconds. Large requests, paths containing notifications in any
            ' letter case, and any request with a body (set below) get just under
            ' Integer.MaxValue, roughly 24.8 days; everything else gets 30 seconds.
            If largeRequest Then
                request.Timeout = 2147483644
            Else
                request.Timeout = 30000
                If restPath.ToLower.Contains("notifications") Then
                    request.Timeout = 2147483644
                End If
            End If

            request.Method = verb
            ' Declares an empty body; it is replaced by the byte count below when postString is
            ' not empty.
            request.ContentLength = 0

            If headerData IsNot Nothing Then
                For Each header As postInfo In headerData
                    ' A name that Headers.Add rejects throws, and the outer Catch returns an empty
                    ' string without sending anything.
                    request.Headers.Add(header.name, header.value)
                Next
            End If

            If postString <> "" Then
                request.ContentType = "application/x-www-form-urlencoded"
                request.Timeout = 2147483644
                Dim encodedBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(postString)

                ' ContentLength must be the UTF-8 byte count, not the character count: "a=ñ" is 3
                ' characters but 4 bytes.
                request.ContentLength = encodedBytes.Length
                request.GetRequestStream().Write(encodedBytes, 0, encodedBytes.Length)

            End If

            Dim responseStream As Stream

            Try
                ' GetResponse throws for error status codes as well as for network failures, so
                ' both take the retry path.
                responseStream = request.GetResponse().GetResponseStream()
            Catch ex As Exception
                Console.Write(ex.Message)
                ' An error status comes with a response of its own, which holds the connection
                ' until it is closed.
                TryCast(ex, WebException)?.Response?.Close()
                ' Only one retry: the first failure calls again with tryNumber 1 and the same
                ' body, headers and size flag, and a second failure returns an empty string. A
                ' body is sent again on that retry.
                If tryNumber > 0 Then
                    Return ""
                End If
                ' Passing False makes the shared counter count this retry instead of resetting it.
                Return callRESTfunction(restPath, verb, postString, headerData, False, tryNumber + 1, largeRequest)

            End Try

            Dim reader As New StreamReader(responseStream)
            Dim jsonstring As String = ""
            Dim result As String = ""

            Try
                ' ReadLine strips line endings and the lines are joined with no separator, so a
                ' body with "a" and "b" on two lines comes back as "ab".
                While (jsonstring IsNot Nothing)
                    jsonstring = reader.ReadLine
                    If jsonstring IsNot Nothing Then
                        result = result & jsonstring
                    End If
                End While
            Finally
                ' Closing in Finally releases the response even when reading throws; the outer
                ' Catch then returns an empty string.
                reader.Close()
                responseStream.Close()
            End Try

            Return result
        Catch ex As Exception
            ' Any other failure also ends as an empty string, such as an invalid restPath or an
            ' error while writing the body.
            Return ""
        End Try

    End Function

End Class
