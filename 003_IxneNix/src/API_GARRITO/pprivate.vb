' Wraps three private REST endpoints, each as a blocking method plus an _async twin. A blocking
' method puts its encoded inputs into a URL under http.baseURL, calls http.callRESTfunction, and
' treats an empty reply as failure. Any other reply is parsed as a JSON object and mapped by
' http.deserializeDictionary onto the method's response type, after which the method raises its
' DidFinish event and returns the object. The _async variants start a thread that runs the
' blocking method through Model.http.runAsyncCall, so event handlers are the only way they report
' back.
Namespace API_GARRITO
Public Class pprivate
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Nothing becomes an empty string, so the parameter is sent empty instead of being dropped.
    ''' Other input is percent-encoded, so a space becomes "%20" and "&amp;" becomes "%26".
    ''' </summary>
    Private Shared Function encodeValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return Uri.EscapeDataString(value)
    End Function
    Public Function getMD5passwordOfOldCalnedexUser(ByVal mail As String, ByVal secret As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As IxneNix.API_GARRITO.stringResponse
        ' mail is a path segment, not a query value. Encoding turns "/" into "%2F" and "@" into
        ' "%40", which keeps the whole address inside one segment of the route.
        Dim callResult As String = http.callRESTfunction(http.baseURL & "pprivate/oldMd5/" & encodeValue(mail) & "/?secret=" & encodeValue(secret) & "&locale=" & encodeValue(locale) & "", "GET", "", Nothing, True, 0, largeRequest)
        ' Listeners get Nothing here, while the direct caller gets a new empty stringResponse, so
        ' the two paths report failure differently.
        If callResult = "" Then
            RaiseEvent getMD5passwordOfOldCalnedexUserDidFinish(Nothing)
            Return New stringResponse
        Else
            Dim json As New System.Web.Script.Serialization.JavaScriptSerializer
            ' Lifts the serializer's default size limit so long replies parse.
            json.MaxJsonLength = Int32.MaxValue - 3
            Dim getList As Dictionary(Of String, Object) = json.DeserializeObject(callResult)
            ' newObject is typed Object, so its conversion to stringResponse happens at run time
            ' on Return and RaiseEvent.
            Dim newObject As Object = http.deserializeDictionary(GetType(stringResponse), getList)
            RaiseEvent getMD5passwordOfOldCalnedexUserDidFinish(newObject)
            Return newObject
        End If
    End Function
    Public Event getMD5passwordOfOldCalnedexUserDidFinish(ByVal value As IxneNix.API_GARRITO.stringResponse)
    Public Sub getMD5passwordOfOldCalnedexUser_async(ByVal mail As String, ByVal secret As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' The event fires on the new worker thread, not the caller's, so UI handlers must marshal
        ' back. The second delegate raises the event with Nothing.
        Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getMD5passwordOfOldCalnedexUser(mail, secret, locale, largeRequest), Sub() RaiseEvent getMD5passwordOfOldCalnedexUserDidFinish(Nothing)))
        thread.Start()
    End Sub

    Public Function getCalnedexUser(ByVal mail As String, ByVal secret As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As IxneNix.API_GARRITO.userResponse
        ' Uses the same mail-in-path pattern as the previous method, so the encoding rule applies
        ' again. The reply maps onto userResponse instead.
        Dim callResult As String = http.callRESTfunction(http.baseURL & "pprivate/getCalnedexUser/" & encodeValue(mail) & "/?secret=" & encodeValue(secret) & "&locale=" & encodeValue(locale) & "", "GET", "", Nothing, True, 0, largeRequest)
        ' An empty reply raises the event with Nothing but returns a fresh userResponse.
        If callResult = "" Then
            RaiseEvent getCalnedexUserDidFinish(Nothing)
            Return New userResponse
        Else
            Dim json As New System.Web.Script.Serialization.JavaScriptSerializer
            json.MaxJsonLength = Int32.MaxValue - 3
            Dim getList As Dictionary(Of String, Object) = json.DeserializeObject(callResult)
            Dim newObject As Object = http.deserializeDictionary(GetType(userResponse), getList)
            RaiseEvent getCalnedexUserDidFinish(newObject)
            Return newObject
        End If
    End Function
    Public Event getCalnedexUserDidFinish(ByVal value As IxneNix.API_GARRITO.userResponse)
    Public Sub getCalnedexUser_async(ByVal mail As String, ByVal secret As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getCalnedexUser(mail, secret, locale, largeRequest), Sub() RaiseEvent getCalnedexUserDidFinish(Nothing)))
        thread.Start()
    End Sub

    Public Function getInfoFromImagatzem(ByVal token As String, ByVal deviceId As String, ByVal SecCod As String, ByVal CliCod As String, ByVal NCamp As String, ByVal txtsearch As String, Optional ByVal largeRequest As Boolean = False) As IxneNix.API_GARRITO.nameValueResponse
        ' This endpoint takes token and deviceId instead of secret and sends no locale. All six
        ' text inputs are query values, and each passes through encodeValue.
        Dim callResult As String = http.callRESTfunction(http.baseURL & "pprivate/getInfoFromImagatzem/?token=" & encodeValue(token) & "&deviceId=" & encodeValue(deviceId) & "&SecCod=" & encodeValue(SecCod) & "&CliCod=" & encodeValue(CliCod) & "&NCamp=" & encodeValue(NCamp) & "&txtsearch=" & encodeValue(txtsearch) & "", "GET", "", Nothing, True, 0, largeRequest)
        ' A failed call again gives Nothing to listeners and an empty nameValueResponse to the
        ' caller.
        If callResult = "" Then
            RaiseEvent getInfoFromImagatzemDidFinish(Nothing)
            Return New nameValueResponse
        Else
            Dim json As New System.Web.Script.Serialization.JavaScriptSerializer
            json.MaxJsonLength = Int32.MaxValue - 3
            Dim getList As Dictionary(Of String, Object) = json.DeserializeObject(callResult)
            ' The parsed dictionary is mapped onto nameValueResponse.
            Dim newObject As Object = http.deserializeDictionary(GetType(nameValueResponse), getList)
            RaiseEvent getInfoFromImagatzemDidFinish(newObject)
            Return newObject
        End If
    End Function
    Public Event getInfoFromImagatzemDidFinish(ByVal value As IxneNix.API_GARRITO.nameValueResponse)
    Public Sub getInfoFromImagatzem_async(ByVal token As String, ByVal deviceId As String, ByVal SecCod As String, ByVal CliCod As String, ByVal NCamp As String, ByVal txtsearch As String, Optional ByVal largeRequest As Boolean = False)
        ' Starts a foreground thread per call, which keeps the process running until the request
        ' finishes. The second delegate raises the event with Nothing.
        Dim thread As New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() getInfoFromImagatzem(token, deviceId, SecCod, CliCod, NCamp, txtsearch, largeRequest), Sub() RaiseEvent getInfoFromImagatzemDidFinish(Nothing)))
        thread.Start()
    End Sub

End Class
End Namespace
