Imports Model.bs
Imports System.Web.Script.Serialization
Imports System.Threading
Imports Model.API.helpers

Namespace API

''' <summary>
''' Wraps four sign-in and account REST calls: create a company, check a token, request a token and
''' change a user's password. Each has a blocking function that builds the URL, calls
''' http.callRESTfunction, parses the JSON and maps it with http.deserializeDictionary. A paired
''' _async sub runs that function on a new thread. Each function raises its ...DidFinish event
''' itself before returning, so handlers fire for both forms. Every request is a GET, with all
''' inputs carried in the query string.
''' </summary>
Public Class login

#Region "createCompany"
    Public Event createCompanyDidFinish(value As basicResponse)
    Public Sub createCompany_async(name As String, mail As String, locale As String, userPassword As String, Optional largeRequest As Boolean = False)
        ' The second lambda given to http.runAsyncCall raises the event with Nothing. That is the
        ' same value subscribers get for an empty response, so the two cases look alike to them.
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.createCompany(name, mail, locale, userPassword, largeRequest), Sub() RaiseEvent createCompanyDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function createCompany(name As String, mail As String, locale As String, userPassword As String, Optional largeRequest As Boolean = False) As basicResponse
        ' Creating a company still uses GET, so every field travels in the URL. For example, name
        ' "My Co" is sent as name=My%20Co.
        Dim sJson = http.callRESTfunction(http.baseURL & "login/companies/" & "?name=" & encodeParam(name) & "&mail=" & encodeParam(mail) & "&locale=" & encodeParam(locale) & "&userPassword=" & encodeParam(userPassword), "GET", "", Nothing, True, 0, largeRequest)
        ' Subscribers get Nothing, but the direct caller gets an empty basicResponse. So a caller
        ' of the sync form cannot detect this case by testing the return value for Nothing.
        If sJson = "" Then RaiseEvent createCompanyDidFinish(Nothing) : Return New basicResponse
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(basicResponse), oReturn)
        RaiseEvent createCompanyDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

#Region "tokenIsValid"
    Public Event tokenIsValidDidFinish(value As basicResponse)
    Public Sub tokenIsValid_async(token As String, deviceID As String, locale As String, Optional largeRequest As Boolean = False)
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.tokenIsValid(token, deviceID, locale, largeRequest), Sub() RaiseEvent tokenIsValidDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function tokenIsValid(token As String, deviceID As String, locale As String, Optional largeRequest As Boolean = False) As basicResponse
        ' The key here is spelled deviceID, unlike deviceId in requestToken and the groups calls.
        ' Query keys are sent exactly as written, so the two spellings are different keys.
        Dim sJson = http.callRESTfunction(http.baseURL & "login/token/" & "?token=" & encodeParam(token) & "&deviceID=" & encodeParam(deviceID) & "&locale=" & encodeParam(locale), "GET", "", Nothing, True, 0, largeRequest)
        If sJson = "" Then RaiseEvent tokenIsValidDidFinish(Nothing) : Return New basicResponse
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(basicResponse), oReturn)
        RaiseEvent tokenIsValidDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

#Region "requestToken"
    ''' <summary>
    ''' This is the only call in the class whose result is a stringResponse rather than a
    ''' basicResponse.
    ''' </summary>
    Public Event requestTokenDidFinish(value As stringResponse)
    Public Sub requestToken_async(mail As String, password As String, deviceId As String, deviceBrand As String, locale As String, Optional largeRequest As Boolean = False)
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.requestToken(mail, password, deviceId, deviceBrand, locale, largeRequest), Sub() RaiseEvent requestTokenDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function requestToken(mail As String, password As String, deviceId As String, deviceBrand As String, locale As String, Optional largeRequest As Boolean = False) As stringResponse
        ' deviceBrand is sent alongside deviceId, and both are encoded. A Nothing value still
        ' appears as an empty key, such as deviceBrand=.
        Dim sJson = http.callRESTfunction(http.baseURL & "login/request/" & "?mail=" & encodeParam(mail) & "&password=" & encodeParam(password) & "&deviceId=" & encodeParam(deviceId) & "&deviceBrand=" & encodeParam(deviceBrand) & "&locale=" & encodeParam(locale), "GET", "", Nothing, True, 0, largeRequest)
        If sJson = "" Then RaiseEvent requestTokenDidFinish(Nothing) : Return New stringResponse
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(stringResponse), oReturn)
        RaiseEvent requestTokenDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

#Region "changeUserPassword"
    Public Event changeUserPasswordDidFinish(value As basicResponse)
    Public Sub changeUserPassword_async(mail As String, locale As String, userPassword As String, utctime As String, validationhash As String, Optional largeRequest As Boolean = False)
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.changeUserPassword(mail, locale, userPassword, utctime, validationhash, largeRequest), Sub() RaiseEvent changeUserPasswordDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function changeUserPassword(mail As String, locale As String, userPassword As String, utctime As String, validationhash As String, Optional largeRequest As Boolean = False) As basicResponse
        ' utctime and validationhash are only encoded and passed through. Nothing here reads the
        ' clock or computes a hash, so the caller must supply both values ready to use.
        Dim sJson = http.callRESTfunction(http.baseURL & "login/changeUserPassword/" & "?mail=" & encodeParam(mail) & "&locale=" & encodeParam(locale) & "&userPassword=" & encodeParam(userPassword) & "&utctime=" & encodeParam(utctime) & "&validationhash=" & encodeParam(validationhash), "GET", "", Nothing, True, 0, largeRequest)
        If sJson = "" Then RaiseEvent changeUserPasswordDidFinish(Nothing) : Return New basicResponse
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(basicResponse), oReturn)
        RaiseEvent changeUserPasswordDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

    ''' <summary>
    ''' This is the same helper as in groups, but it is Private Shared, so each class holds its own
    ''' copy. Nothing yields "" instead of the ArgumentNullException that EscapeDataString would
    ''' raise.
    ''' </summary>
    Private Shared Function encodeParam(value As String) As String
        If value Is Nothing Then Return ""
        Return System.Uri.EscapeDataString(value)
    End Function


End Class

End Namespace
