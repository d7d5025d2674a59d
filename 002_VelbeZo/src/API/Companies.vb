' Wraps the company endpoints of a REST service as pairs of blocking and thread-based calls. Each
' blocking function builds a URL from baseURL, passing every argument through encodeParameter, and
' sends it through callRESTfunction. It then turns the JSON reply into a dictionary and that into
' a typed response via deserializeDictionary. The result is raised on the operation's DidFinish
' event and also returned, so callers can read the return value or subscribe. Each _async sub runs
' the matching blocking function on a new thread through http.runAsyncCall, where the event is the
' only way to get the result.
Imports System.Web.Script.Serialization
Imports System.Threading
Imports Model.SignRequest
Imports Model.SignResponse
Imports Model.CertificateResponse
Imports Model.CertificateRequest
Imports Model.DistributorResponse
Imports Model.UserLoginResponse
Imports Model.PDFConfigurationResponse

Namespace API
    ''' <summary>
    ''' Companies keeps no state besides its event handlers. The events are instance events, so a
    ''' handler attached to one Companies object only hears calls made through that same object.
    ''' </summary>
    Public Class Companies

        ''' <summary>
        ''' Percent-encodes one query or path value with Uri.EscapeDataString so reserved characters
        ''' cannot break the URL structure. For example, "a b&amp;c" becomes "a%20b%26c" instead of
        ''' starting a new parameter at the ampersand, and a slash in an id becomes %2F instead of
        ''' adding a path segment.
        ''' </summary>
        Private Shared Function encodeParameter(value As String) As String
            ' EscapeDataString throws on Nothing, so Nothing and empty both map to "". The
            ' parameter name is still sent with an empty value, for example "&mail=".
            If String.IsNullOrEmpty(value) Then Return ""
            Return System.Uri.EscapeDataString(value)
        End Function

        ''' <summary>
        ''' Raised once per blocking call, with the parsed response or with Nothing when the reply
        ''' was empty. Handlers run on whichever thread made the call, which is the worker thread
        ''' when getCompany_async is used.
        ''' </summary>
        Public Event getCompanyDidFinish(value As CompanyResponse)
        ''' <summary>
        ''' Blocking request for the company tied to token. The result is raised on
        ''' getCompanyDidFinish before it is returned, so a handler sees it before the caller does.
        ''' </summary>
        Public Function getCompany(token As String, Optional largeRequest As Boolean = False) As CompanyResponse
            ' The trailing arguments ("", Nothing, True, 0, largeRequest) are identical in every
            ' request of this class. Only the URL and the verb vary: GET for reads, POST for add,
            ' addDemo, update and remove.
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Company/?token=" & encodeParameter(token) & "", "GET", "", Nothing, True, 0, largeRequest)
            ' In Visual Basic a Nothing string compares equal to "", so this branch covers both an
            ' empty reply and a missing one.
            If responseJSON = "" Then
                RaiseEvent getCompanyDidFinish(Nothing)
                ' On an empty reply the event gets Nothing but the caller gets a fresh default
                ' CompanyResponse. Synchronous callers therefore never receive Nothing and must
                ' tell failure from a real result by the object's contents.
                Return New CompanyResponse
            End If
            ' MaxJsonLength is raised close to Int32.MaxValue because the serializer's default
            ' limit would throw on large replies. DeserializeObject yields a Dictionary(Of String,
            ' Object) only for a JSON object; a top-level array or scalar makes this implicit
            ' conversion throw.
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            ' deserializeDictionary is given the target type explicitly. Its Object result is
            ' converted implicitly to CompanyResponse both when raised and when returned.
            Dim result As Object = deserializeDictionary(GetType(CompanyResponse), responseDictionary)
            RaiseEvent getCompanyDidFinish(result)
            Return result
        End Function

        Sub getCompany_async(token As String, Optional largeRequest As Boolean = False)
            ' This is a foreground thread, so it keeps the process alive until the request ends.
            ' An exception from the call is caught by http.runAsyncCall, which raises the event
            ' with Nothing.
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() getCompany(token, largeRequest), Sub() RaiseEvent getCompanyDidFinish(Nothing)))
            ' Start returns at once and hands nothing back, so the caller should subscribe to
            ' getCompanyDidFinish before calling, since the event may fire before this sub's
            ' caller continues.
            h.Start()
        End Sub


        Public Event getCompanyAsDistributorDidFinish(value As CompanyResponse)
        ''' <summary>
        ''' Same as getCompany, but the company is named by idCompany in the URL path rather than
        ''' only by the token.
        ''' </summary>
        Public Function getCompanyAsDistributor(idCompany As String, token As String, Optional largeRequest As Boolean = False) As CompanyResponse
            ' idCompany is encoded as a path segment, and the token follows as a query parameter
            ' after "/?".
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Company/" & encodeParameter(idCompany) & "/?token=" & encodeParameter(token) & "", "GET", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent getCompanyAsDistributorDidFinish(Nothing)
                Return New CompanyResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(CompanyResponse), responseDictionary)
            RaiseEvent getCompanyAsDistributorDidFinish(result)
            Return result
        End Function

        Sub getCompanyAsDistributor_async(idCompany As String, token As String, Optional largeRequest As Boolean = False)
            ' Same thread pattern as getCompany_async, bound to getCompanyAsDistributorDidFinish
            ' instead.
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() getCompanyAsDistributor(idCompany, token, largeRequest), Sub() RaiseEvent getCompanyAsDistributorDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event addCompanyDidFinish(value As basicResponse)
        ''' <summary>
        ''' Creates a company, with every field sent in the query string of a POST whose body is
        ''' empty. The licence limits travel as strings and are not checked or parsed here.
        ''' </summary>
        Public Function addCompany(token As String, name As String, mail As String, contactMails As String, CIF As String, idDistributor As String, password As String, licenceMode As String, licenceTabletLimit As String, licenceSignatureLimitPerMonth As String, Optional largeRequest As Boolean = False) As basicResponse
            ' Parameter order in the URL mirrors the signature, and an empty argument still
            ' appears. For example, idDistributor = "" yields "&idDistributor=&password=".
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/add/?token=" & encodeParameter(token) & "&name=" & encodeParameter(name) & "&mail=" & encodeParameter(mail) & "&contactMails=" & encodeParameter(contactMails) & "&CIF=" & encodeParameter(CIF) & "&idDistributor=" & encodeParameter(idDistributor) & "&password=" & encodeParameter(password) & "&licenceMode=" & encodeParameter(licenceMode) & "&licenceTabletLimit=" & encodeParameter(licenceTabletLimit) & "&licenceSignatureLimitPerMonth=" & encodeParameter(licenceSignatureLimitPerMonth) & "", "POST", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent addCompanyDidFinish(Nothing)
                Return New basicResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(basicResponse), responseDictionary)
            RaiseEvent addCompanyDidFinish(result)
            Return result
        End Function

        Sub addCompany_async(token As String, name As String, mail As String, contactMails As String, CIF As String, idDistributor As String, password As String, licenceMode As String, licenceTabletLimit As String, licenceSignatureLimitPerMonth As String, Optional largeRequest As Boolean = False)
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() addCompany(token, name, mail, contactMails, CIF, idDistributor, password, licenceMode, licenceTabletLimit, licenceSignatureLimitPerMonth, largeRequest), Sub() RaiseEvent addCompanyDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event addDemoCompanyDidFinish(value As basicResponse)
        ''' <summary>
        ''' Unlike the other requests in this class, this URL carries no token.
        ''' </summary>
        Public Function addDemoCompany(name As String, mail As String, password As String, optionalDistributorId As String, Optional largeRequest As Boolean = False) As basicResponse
            ' optionalDistributorId may be Nothing or empty. encodeParameter turns both into "",
            ' so the URL then ends in "&optionalDistributorId=".
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/addDemo/?name=" & encodeParameter(name) & "&mail=" & encodeParameter(mail) & "&password=" & encodeParameter(password) & "&optionalDistributorId=" & encodeParameter(optionalDistributorId) & "", "POST", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent addDemoCompanyDidFinish(Nothing)
                Return New basicResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(basicResponse), responseDictionary)
            RaiseEvent addDemoCompanyDidFinish(result)
            Return result
        End Function

        Sub addDemoCompany_async(name As String, mail As String, password As String, optionalDistributorId As String, Optional largeRequest As Boolean = False)
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() addDemoCompany(name, mail, password, optionalDistributorId, largeRequest), Sub() RaiseEvent addDemoCompanyDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event updateCompanyDidFinish(value As CompanyResponse)
        ''' <summary>
        ''' Updates the company named by idCompany and returns a CompanyResponse rather than a
        ''' basicResponse. The URL has no idDistributor parameter, so this call never sends one.
        ''' </summary>
        Public Function updateCompany(idCompany As String, token As String, name As String, mail As String, contactMails As String, CIF As String, password As String, licenceMode As String, licenceTabletLimit As String, licenceSignatureLimitPerMonth As String, Optional largeRequest As Boolean = False) As CompanyResponse
            ' Same query layout as addCompany minus idDistributor, with the encoded id placed in
            ' the path before "/?token=".
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/update/" & encodeParameter(idCompany) & "/?token=" & encodeParameter(token) & "&name=" & encodeParameter(name) & "&mail=" & encodeParameter(mail) & "&contactMails=" & encodeParameter(contactMails) & "&CIF=" & encodeParameter(CIF) & "&password=" & encodeParameter(password) & "&licenceMode=" & encodeParameter(licenceMode) & "&licenceTabletLimit=" & encodeParameter(licenceTabletLimit) & "&licenceSignatureLimitPerMonth=" & encodeParameter(licenceSignatureLimitPerMonth) & "", "POST", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent updateCompanyDidFinish(Nothing)
                Return New CompanyResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(CompanyResponse), responseDictionary)
            RaiseEvent updateCompanyDidFinish(result)
            Return result
        End Function

        Sub updateCompany_async(idCompany As String, token As String, name As String, mail As String, contactMails As String, CIF As String, password As String, licenceMode As String, licenceTabletLimit As String, licenceSignatureLimitPerMonth As String, Optional largeRequest As Boolean = False)
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() updateCompany(idCompany, token, name, mail, contactMails, CIF, password, licenceMode, licenceTabletLimit, licenceSignatureLimitPerMonth, largeRequest), Sub() RaiseEvent updateCompanyDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event removeCompaniesDidFinish(value As basicResponse)
        ''' <summary>
        ''' Removal is a POST to a path ending in the encoded id, and its reply is parsed as a
        ''' basicResponse.
        ''' </summary>
        Public Function removeCompanies(idCompany As String, token As String, Optional largeRequest As Boolean = False) As basicResponse
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/remove/" & encodeParameter(idCompany) & "/?token=" & encodeParameter(token) & "", "POST", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent removeCompaniesDidFinish(Nothing)
                Return New basicResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(basicResponse), responseDictionary)
            RaiseEvent removeCompaniesDidFinish(result)
            Return result
        End Function

        Sub removeCompanies_async(idCompany As String, token As String, Optional largeRequest As Boolean = False)
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() removeCompanies(idCompany, token, largeRequest), Sub() RaiseEvent removeCompaniesDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event checkEmailAvailabilityDidFinish(value As basicResponse)
        ''' <summary>
        ''' The address is encoded so characters such as "+" survive. For example, "a+b" is sent as
        ''' "a%2Bb" instead of a bare plus that form decoding would read as a space.
        ''' </summary>
        Public Function checkEmailAvailability(token As String, email As String, Optional largeRequest As Boolean = False) As basicResponse
            ' Unlike the add, update and remove calls, this check is a GET, so repeating it sends
            ' nothing but a read request.
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/emailcheck/?token=" & encodeParameter(token) & "&email=" & encodeParameter(email) & "", "GET", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent checkEmailAvailabilityDidFinish(Nothing)
                Return New basicResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(basicResponse), responseDictionary)
            RaiseEvent checkEmailAvailabilityDidFinish(result)
            Return result
        End Function

        Sub checkEmailAvailability_async(token As String, email As String, Optional largeRequest As Boolean = False)
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() checkEmailAvailability(token, email, largeRequest), Sub() RaiseEvent checkEmailAvailabilityDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event getCurrentMonthSignatureCountDidFinish(value As integerResponse)
        ''' <summary>
        ''' Returns an integerResponse for the current month. No month or date is sent, so which
        ''' month counts as current is left to the other side of the request.
        ''' </summary>
        Public Function getCurrentMonthSignatureCount(idCompany As String, token As String, Optional largeRequest As Boolean = False) As integerResponse
            ' Path layout matches getTotalSignatureCount except for the segment name; both put the
            ' encoded id before "/?token=".
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/currentMonthSignatureCount/" & encodeParameter(idCompany) & "/?token=" & encodeParameter(token) & "", "GET", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent getCurrentMonthSignatureCountDidFinish(Nothing)
                Return New integerResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(integerResponse), responseDictionary)
            RaiseEvent getCurrentMonthSignatureCountDidFinish(result)
            Return result
        End Function

        Sub getCurrentMonthSignatureCount_async(idCompany As String, token As String, Optional largeRequest As Boolean = False)
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() getCurrentMonthSignatureCount(idCompany, token, largeRequest), Sub() RaiseEvent getCurrentMonthSignatureCountDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event getTotalSignatureCountDidFinish(value As integerResponse)
        ''' <summary>
        ''' Same request shape as getCurrentMonthSignatureCount, differing only in the path segment
        ''' and the event raised.
        ''' </summary>
        Public Function getTotalSignatureCount(idCompany As String, token As String, Optional largeRequest As Boolean = False) As integerResponse
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/totalSignatureCount/" & encodeParameter(idCompany) & "/?token=" & encodeParameter(token) & "", "GET", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent getTotalSignatureCountDidFinish(Nothing)
                Return New integerResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(integerResponse), responseDictionary)
            RaiseEvent getTotalSignatureCountDidFinish(result)
            Return result
        End Function

        Sub getTotalSignatureCount_async(idCompany As String, token As String, Optional largeRequest As Boolean = False)
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() getTotalSignatureCount(idCompany, token, largeRequest), Sub() RaiseEvent getTotalSignatureCountDidFinish(Nothing)))
            h.Start()
        End Sub

        Public Event getYearlySignatureCountDidFinish(value As ListOfIntegerResponse)
        ''' <summary>
        ''' year is passed as a string and only escaped, never parsed, so a non-numeric value is
        ''' sent as given apart from encoding. The reply is parsed as a ListOfIntegerResponse.
        ''' </summary>
        Public Function getYearlySignatureCount(idCompany As String, token As String, year As String, Optional largeRequest As Boolean = False) As ListOfIntegerResponse
            ' Digits are unchanged by EscapeDataString, so a plain numeric year appears in the URL
            ' exactly as passed.
            Dim responseJSON As String = callRESTfunction(baseURL & "Companies/Companies/yearlySignatureCount/" & encodeParameter(idCompany) & "/?token=" & encodeParameter(token) & "&year=" & encodeParameter(year) & "", "GET", "", Nothing, True, 0, largeRequest)
            If responseJSON = "" Then
                RaiseEvent getYearlySignatureCountDidFinish(Nothing)
                Return New ListOfIntegerResponse
            End If
            Dim responseDictionary As Dictionary(Of String, Object) = (New JavaScriptSerializer() With {.MaxJsonLength = Int32.MaxValue - 3}).DeserializeObject(responseJSON)
            Dim result As Object = deserializeDictionary(GetType(ListOfIntegerResponse), responseDictionary)
            RaiseEvent getYearlySignatureCountDidFinish(result)
            Return result
        End Function

        Sub getYearlySignatureCount_async(idCompany As String, token As String, year As String, Optional largeRequest As Boolean = False)
            ' The lambda captures the parameters, so the worker thread uses the values passed to
            ' this sub even after the sub has returned.
            Dim h As New Thread(Sub() http.runAsyncCall(Sub() getYearlySignatureCount(idCompany, token, year, largeRequest), Sub() RaiseEvent getYearlySignatureCountDidFinish(Nothing)))
            h.Start()
        End Sub

    End Class

End Namespace
