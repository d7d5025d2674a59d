Namespace API_GARRITO
Public Class login
    ''' <summary>
    ''' Turns Nothing into an empty string and percent-encodes everything else, so characters such
    ''' as '&amp;', '=' or spaces in a value cannot split or end a query parameter; for example "a
    ''' b&amp;c" becomes "a%20b%26c".
    ''' </summary>
    Private Shared Function encodeQueryValue(value As String) As String
        If value Is Nothing Then Return ""
        Return System.Uri.EscapeDataString(value)
    End Function
    '/login/companies/
    Public Event createCompanyDidFinish(value As basicResponse)
    ''' <summary>
    ''' Every value goes into the GET query string through encodeQueryValue. An empty reply takes
    ''' the early branch below. Any other reply is parsed as JSON and mapped onto basicResponse.
    ''' </summary>
    Public Function createCompany(name As String, mail As String, locale As String, userPassword As String, Optional largeRequest As Boolean = False) As basicResponse
        Dim result As String = callRESTfunction(baseURL + "login/companies/?name=" + encodeQueryValue(name) + "&mail=" + encodeQueryValue(mail) + "&locale=" + encodeQueryValue(locale) + "&userPassword=" + encodeQueryValue(userPassword) + "", "GET", "", Nothing, True, 0, largeRequest)
        ' On an empty reply, handlers receive Nothing but the caller gets a new, empty
        ' basicResponse. Code that checks only the return value therefore never sees Nothing on
        ' this path.
        If (result = "") Then
            RaiseEvent createCompanyDidFinish(Nothing)
            Return New basicResponse
        End If
        ' MaxJsonLength is raised almost to Int32.MaxValue so large replies are not rejected by
        ' the serializer's default length limit. The reply must be a JSON object at the top level,
        ' because the parsed result is assigned to a Dictionary(Of String, Object).
        Dim myValue As Dictionary(Of String, Object) = New Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(result)
        Dim object_ As Object = deserializeDictionary(GetType(basicResponse), myValue)
        ' The event is raised before the return, so handlers and the synchronous caller receive
        ' the same object.
        RaiseEvent createCompanyDidFinish(object_)
        Return object_
    End Function
    Public Sub createCompany_async(name As String, mail As String, locale As String, userPassword As String, Optional largeRequest As Boolean = False)
        ' Each call starts its own thread and throws away the return value, so callers of the
        ' _async form get their result only through createCompanyDidFinish. The second lambda
        ' given to runAsyncCall raises that event with Nothing, the same value handlers see for an
        ' empty reply.
        Dim thread As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() createCompany(name, mail, locale, userPassword, largeRequest), Sub() RaiseEvent createCompanyDidFinish(Nothing)))
        thread.Start()
    End Sub
    '/login/token/
    Public Event tokenIsValidDidFinish(value As basicResponse)
    ''' <summary>
    ''' Follows the same request, parse and raise pattern as createCompany, but for the token check.
    ''' An empty reply gives handlers Nothing and the caller an empty basicResponse.
    ''' </summary>
    Public Function tokenIsValid(token As String, deviceID As String, locale As String, Optional largeRequest As Boolean = False) As basicResponse
        Dim result As String = callRESTfunction(baseURL + "login/token/?token=" + encodeQueryValue(token) + "&deviceID=" + encodeQueryValue(deviceID) + "&locale=" + encodeQueryValue(locale) + "", "GET", "", Nothing, True, 0, largeRequest)
        If (result = "") Then
            RaiseEvent tokenIsValidDidFinish(Nothing)
            Return New basicResponse
        End If
        Dim myValue As Dictionary(Of String, Object) = New Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(result)
        Dim object_ As Object = deserializeDictionary(GetType(basicResponse), myValue)
        RaiseEvent tokenIsValidDidFinish(object_)
        Return object_
    End Function
    ''' <summary>
    ''' Results arrive only through tokenIsValidDidFinish, because the thread discards the return
    ''' value. The fallback lambda reports Nothing through the same event.
    ''' </summary>
    Public Sub tokenIsValid_async(token As String, deviceID As String, locale As String, Optional largeRequest As Boolean = False)
        Dim thread As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() tokenIsValid(token, deviceID, locale, largeRequest), Sub() RaiseEvent tokenIsValidDidFinish(Nothing)))
        thread.Start()
    End Sub
    '/login/request/
    Public Event requestTokenDidFinish(value As stringResponse)
    ''' <summary>
    ''' Unlike the other calls, this one maps the reply onto stringResponse. The empty-reply branch
    ''' therefore returns a new stringResponse rather than a basicResponse.
    ''' </summary>
    Public Function requestToken(mail As String, password As String, deviceId As String, deviceBrand As String, locale As String, Optional largeRequest As Boolean = False) As stringResponse
        Dim result As String = callRESTfunction(baseURL + "login/request/?mail=" + encodeQueryValue(mail) + "&password=" + encodeQueryValue(password) + "&deviceId=" + encodeQueryValue(deviceId) + "&deviceBrand=" + encodeQueryValue(deviceBrand) + "&locale=" + encodeQueryValue(locale) + "", "GET", "", Nothing, True, 0, largeRequest)
        If (result = "") Then
            RaiseEvent requestTokenDidFinish(Nothing)
            Return New stringResponse
        End If
        Dim myValue As Dictionary(Of String, Object) = New Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(result)
        Dim object_ As Object = deserializeDictionary(GetType(stringResponse), myValue)
        RaiseEvent requestTokenDidFinish(object_)
        Return object_
    End Function
    ''' <summary>
    ''' Starts one thread per request, and the outcome reaches subscribers only through
    ''' requestTokenDidFinish.
    ''' </summary>
    Public Sub requestToken_async(mail As String, password As String, deviceId As String, deviceBrand As String, locale As String, Optional largeRequest As Boolean = False)
        Dim thread As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() requestToken(mail, password, deviceId, deviceBrand, locale, largeRequest), Sub() RaiseEvent requestTokenDidFinish(Nothing)))
        thread.Start()
    End Sub
    '/login/changeUserPassword/
    Public Event changeUserPasswordDidFinish(value As basicResponse)
    ''' <summary>
    ''' gendate and validationhash are sent exactly as given, only percent-encoded. Any format they
    ''' must follow is left to the caller and the server.
    ''' </summary>
    Public Function changeUserPassword(mail As String, gendate As String, userPassword As String, validationhash As String, Optional largeRequest As Boolean = False) As basicResponse
        Dim result As String = callRESTfunction(baseURL + "login/changeUserPassword/?mail=" + encodeQueryValue(mail) + "&gendate=" + encodeQueryValue(gendate) + "&userPassword=" + encodeQueryValue(userPassword) + "&validationhash=" + encodeQueryValue(validationhash) + "", "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent changeUserPasswordDidFinish(Nothing)
            Return New basicResponse
        End If

        ' Uses the same serializer settings as the other calls, so the reply here must also be a
        ' top-level JSON object.
        Dim myValue As Dictionary(Of String, Object) = New Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(result)
        Dim object_ As Object = deserializeDictionary(GetType(basicResponse), myValue)

        RaiseEvent changeUserPasswordDidFinish(object_)

        Return object_
    End Function
    ''' <summary>
    ''' Runs changeUserPassword on a new thread, and the fallback lambda raises
    ''' changeUserPasswordDidFinish with Nothing.
    ''' </summary>
    Public Sub changeUserPassword_async(mail As String, gendate As String, userPassword As String, validationhash As String, Optional largeRequest As Boolean = False)
        Dim thread As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() changeUserPassword(mail, gendate, userPassword, validationhash, largeRequest), Sub() RaiseEvent changeUserPasswordDidFinish(Nothing)))
        thread.Start()
    End Sub
    '/login/sendPasswordRecoveryMail/
    Public Event sendPasswordRecoveryMailDidFinish(value As basicResponse)
    ''' <summary>
    ''' Sends only the mail address. An empty reply returns a new, empty basicResponse while
    ''' handlers get Nothing.
    ''' </summary>
    Public Function sendPasswordRecoveryMail(mail As String, Optional largeRequest As Boolean = False) As basicResponse
        Dim result As String = callRESTfunction(baseURL + "login/sendPasswordRecoveryMail/?mail=" + encodeQueryValue(mail) + "", "GET", "", Nothing, True, 0, largeRequest)

        If (result = "") Then
            RaiseEvent sendPasswordRecoveryMailDidFinish(Nothing)
            Return New basicResponse
        End If

        Dim myValue As Dictionary(Of String, Object) = New Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(result)
        Dim object_ As Object = deserializeDictionary(GetType(basicResponse), myValue)

        RaiseEvent sendPasswordRecoveryMailDidFinish(object_)

        Return object_
    End Function
    ''' <summary>
    ''' As with the other _async methods, the result comes back only through
    ''' sendPasswordRecoveryMailDidFinish, and the fallback lambda passes Nothing.
    ''' </summary>
    Public Sub sendPasswordRecoveryMail_async(mail As String, Optional largeRequest As Boolean = False)
        Dim thread As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() sendPasswordRecoveryMail(mail, largeRequest), Sub() RaiseEvent sendPasswordRecoveryMailDidFinish(Nothing)))
        thread.Start()
    End Sub
End Class
End Namespace
