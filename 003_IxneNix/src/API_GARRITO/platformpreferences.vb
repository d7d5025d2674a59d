' Wraps two platform-preferences REST endpoints, each as a blocking method plus an _async twin. A
' blocking method builds a URL from http.baseURL with percent-encoded query values and sends it
' through http.callRESTfunction. A non-empty JSON reply is turned into the typed response by
' http.deserializeDictionary, and the method raises the matching DidFinish event and returns the
' object. The _async variants only start a thread that runs the blocking method under
' Model.http.runAsyncCall, so their callers learn the outcome through the event alone.
Namespace API_GARRITO
Public Class platformpreferences
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Maps Nothing to an empty string, so the parameter is still sent with no value: locale
    ''' Nothing gives "&amp;locale=". Other values are percent-encoded, so "a b&amp;c" becomes
    ''' "a%20b%26c" and cannot split into extra query fields.
    ''' </summary>
    Private Shared Function encodeValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return Uri.EscapeDataString(value)
    End Function
    Public Function updatePreferences(ByVal secret As String, ByVal locale As String, ByVal keyColor As String, ByVal apiLoginPageUrl As String, ByVal apiUrl As String, ByVal apiAppCode As String, ByVal SMTPHost As String, ByVal SMTPUser As String, ByVal SMTPPassword As String, ByVal SMTPSSL As String, ByVal autoUpdate As String, ByVal updateHour As String, ByVal updateMeridiem As String, ByVal password As String, Optional ByVal largeRequest As Boolean = False) As IxneNix.API_GARRITO.basicResponse
        ' The request is a POST with an empty body argument, so every field, both passwords
        ' included, travels in the query string and must go through encodeValue.
        Dim callResult As String = http.callRESTfunction(http.baseURL & "platformpreferences/general/?secret=" & encodeValue(secret) & "&locale=" & encodeValue(locale) & "&keyColor=" & encodeValue(keyColor) & "&apiLoginPageUrl=" & encodeValue(apiLoginPageUrl) & "&apiUrl=" & encodeValue(apiUrl) & "&apiAppCode=" & encodeValue(apiAppCode) & "&SMTPHost=" & encodeValue(SMTPHost) & "&SMTPUser=" & encodeValue(SMTPUser) & "&SMTPPassword=" & encodeValue(SMTPPassword) & "&SMTPSSL=" & encodeValue(SMTPSSL) & "&autoUpdate=" & encodeValue(autoUpdate) & "&updateHour=" & encodeValue(updateHour) & "&updateMeridiem=" & encodeValue(updateMeridiem) & "&password=" & encodeValue(password) & "", "POST", "", Nothing, True, 0, largeRequest)
        ' An empty reply is the failure case. Listeners receive Nothing, but the synchronous
        ' caller gets a new default basicResponse, so it cannot use Nothing to spot the failure.
        If callResult = "" Then
            RaiseEvent updatePreferencesDidFinish(Nothing)
            Return New basicResponse
        Else
            Dim json As New System.Web.Script.Serialization.JavaScriptSerializer
            ' Lifts the serializer's default length limit so a large reply is not rejected while
            ' parsing.
            json.MaxJsonLength = Int32.MaxValue - 3
            ' Invalid JSON, or a top-level JSON value that is not an object, throws here to the
            ' caller; on the _async path Model.http.runAsyncCall catches it.
            Dim getList As Dictionary(Of String, Object) = json.DeserializeObject(callResult)
            Dim newObject As Object = http.deserializeDictionary(GetType(basicResponse), getList)
            RaiseEvent updatePreferencesDidFinish(newObject)
            Return newObject
        End If
    End Function
    Public Event updatePreferencesDidFinish(ByVal value As IxneNix.API_GARRITO.basicResponse)
    Public Sub updatePreferences_async(ByVal secret As String, ByVal locale As String, ByVal keyColor As String, ByVal apiLoginPageUrl As String, ByVal apiUrl As String, ByVal apiAppCode As String, ByVal SMTPHost As String, ByVal SMTPUser As String, ByVal SMTPPassword As String, ByVal SMTPSSL As String, ByVal autoUpdate As String, ByVal updateHour As String, ByVal updateMeridiem As String, ByVal password As String, Optional ByVal largeRequest As Boolean = False)
        ' Each call starts its own foreground thread, which keeps the process alive until the call
        ' ends. The event is raised on that worker thread, so UI handlers must marshal back
        ' themselves. The second delegate raises the event with Nothing.
        Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() updatePreferences(secret, locale, keyColor, apiLoginPageUrl, apiUrl, apiAppCode, SMTPHost, SMTPUser, SMTPPassword, SMTPSSL, autoUpdate, updateHour, updateMeridiem, password, largeRequest), Sub() RaiseEvent updatePreferencesDidFinish(Nothing)))
        thread.Start()
    End Sub

    Public Function getPreferences(ByVal secret As String, ByVal companyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As IxneNix.API_GARRITO.preferencesResponse
        ' Follows the updatePreferences flow, but as a GET scoped by companyId that parses into
        ' preferencesResponse.
        Dim callResult As String = http.callRESTfunction(http.baseURL & "platformpreferences/get/?secret=" & encodeValue(secret) & "&companyId=" & encodeValue(companyId) & "&locale=" & encodeValue(locale) & "", "GET", "", Nothing, True, 0, largeRequest)
        If callResult = "" Then
            RaiseEvent getPreferencesDidFinish(Nothing)
            Return New preferencesResponse
        Else
            Dim json As New System.Web.Script.Serialization.JavaScriptSerializer
            json.MaxJsonLength = Int32.MaxValue - 3
            Dim getList As Dictionary(Of String, Object) = json.DeserializeObject(callResult)
            Dim newObject As Object = http.deserializeDictionary(GetType(preferencesResponse), getList)
            RaiseEvent getPreferencesDidFinish(newObject)
            Return newObject
        End If
    End Function
    Public Event getPreferencesDidFinish(ByVal value As IxneNix.API_GARRITO.preferencesResponse)
    Public Sub getPreferences_async(ByVal secret As String, ByVal companyId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getPreferences(secret, companyId, locale, largeRequest), Sub() RaiseEvent getPreferencesDidFinish(Nothing)))
        thread.Start()
    End Sub

End Class
End Namespace
