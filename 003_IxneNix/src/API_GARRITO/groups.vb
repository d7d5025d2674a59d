' Wraps four group endpoints of a REST service (list, add, update and remove for a company), each
' following the same pattern. Every synchronous method builds a URL under http.baseURL, sends it
' through http.callRESTfunction, parses the JSON reply into a response object with
' http.deserializeDictionary, raises its own finish event and then returns the object. Each _async
' variant starts a new thread that hands the synchronous method to http.runAsyncCall, so callers
' of those variants get results only through the event. No state is kept between calls beyond
' event subscriptions.
Namespace API_GARRITO
Public Class groups
    ''' <summary>
    ''' Subscribers receive the parsed list, or Nothing when the service gave an empty reply.
    ''' </summary>
    Public Delegate Sub getGroupsFromCompanyDidFinishEventHandler(ByVal value As groupListResponse)
    Public Event getGroupsFromCompanyDidFinish As getGroupsFromCompanyDidFinishEventHandler
    Public Function getGroupsFromCompany(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As groupListResponse
        ' Only query values go through Uri.EscapeDataString, with Nothing coalesced to an empty
        ' value; companyId enters the path as given. With companyId "7", token Nothing, deviceId
        ' "d1" and locale "en" the URL is baseURL & "groups/7/?token=&deviceId=d1&locale=en".
        Dim callReturn As String = http.callRESTfunction(http.baseURL & "groups/" & companyId & "/" & "?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
        ' An empty reply still raises the event with Nothing, but the caller gets a fresh empty
        ' groupListResponse, so the return value is not Nothing on this path.
        If callReturn = "" Then
            RaiseEvent getGroupsFromCompanyDidFinish(Nothing)
            Return New groupListResponse()
        End If

        ' 2147483644 sits just below Int32.MaxValue and lifts the serializer's much smaller
        ' default length cap, so large replies parse instead of throwing.
        Dim jsonSerialiser As New System.Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = 2147483644}
        ' The reply must be a JSON object at the top level to fit this Dictionary.
        Dim objectList As Dictionary(Of String, Object) = jsonSerialiser.DeserializeObject(callReturn)
        Dim classObject = http.deserializeDictionary(GetType(groupListResponse), objectList)
        ' The event fires before Return, so handlers run before the synchronous caller sees the
        ' value.
        RaiseEvent getGroupsFromCompanyDidFinish(classObject)
        Return classObject
    End Function
    Public Sub getGroupsFromCompany_async(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' runAsyncCall gets two lambdas: the synchronous call, which raises the event itself, and
        ' one that raises the same event with Nothing. New threads are foreground by default, so a
        ' pending call can keep the process running.
        Dim sta As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() Me.getGroupsFromCompany(companyId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getGroupsFromCompanyDidFinish(Nothing)))
        sta.Start()
    End Sub
    Public Delegate Sub addGroupToCompanyDidFinishEventHandler(ByVal value As basicResponse)
    Public Event addGroupToCompanyDidFinish As addGroupToCompanyDidFinishEventHandler
    Public Function addGroupToCompany(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal name As String, ByVal description As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' Although the method is POST, every value travels in the query string and the body
        ' argument is empty; "Sales team" as name is sent as "Sales%20team".
        Dim callReturn As String = http.callRESTfunction(http.baseURL & "groups/" & companyId & "/" & "add" & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&description=" & Uri.EscapeDataString(If(description, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
        If callReturn = "" Then
            RaiseEvent addGroupToCompanyDidFinish(Nothing)
            Return New basicResponse()
        End If

        Dim jsonSerialiser As New System.Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = 2147483644}
        Dim objectList As Dictionary(Of String, Object) = jsonSerialiser.DeserializeObject(callReturn)
        Dim classObject = http.deserializeDictionary(GetType(basicResponse), objectList)
        RaiseEvent addGroupToCompanyDidFinish(classObject)
        Return classObject
    End Function
    Public Sub addGroupToCompany_async(ByVal companyId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal name As String, ByVal description As String, Optional ByVal largeRequest As Boolean = False)
        Dim sta As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() Me.addGroupToCompany(companyId, token, deviceId, locale, name, description, largeRequest), Sub() RaiseEvent addGroupToCompanyDidFinish(Nothing)))
        sta.Start()
    End Sub
    Public Delegate Sub updateGroupDidFinishEventHandler(ByVal value As basicResponse)
    Public Event updateGroupDidFinish As updateGroupDidFinishEventHandler
    Public Function updateGroup(ByVal companyId As String, ByVal groupId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal name As String, ByVal description As String, ByVal memberIdsSeparatedByComma As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' groupId is a raw path segment after "update/". The member list is escaped as one value,
        ' so "3,5" is sent as "3%2C5" for the server to split.
        Dim callReturn As String = http.callRESTfunction(http.baseURL & "groups/" & companyId & "/" & "update" & "/" & groupId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&description=" & Uri.EscapeDataString(If(description, "")) & "&memberIdsSeparatedByComma=" & Uri.EscapeDataString(If(memberIdsSeparatedByComma, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
        If callReturn = "" Then
            RaiseEvent updateGroupDidFinish(Nothing)
            Return New basicResponse()
        End If

        Dim jsonSerialiser As New System.Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = 2147483644}
        Dim objectList As Dictionary(Of String, Object) = jsonSerialiser.DeserializeObject(callReturn)
        Dim classObject = http.deserializeDictionary(GetType(basicResponse), objectList)
        RaiseEvent updateGroupDidFinish(classObject)
        Return classObject
    End Function
    Public Sub updateGroup_async(ByVal companyId As String, ByVal groupId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, ByVal name As String, ByVal description As String, ByVal memberIdsSeparatedByComma As String, Optional ByVal largeRequest As Boolean = False)
        ' Same thread arrangement as getGroupsFromCompany_async; callers learn the outcome only
        ' from updateGroupDidFinish.
        Dim sta As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() Me.updateGroup(companyId, groupId, token, deviceId, locale, name, description, memberIdsSeparatedByComma, largeRequest), Sub() RaiseEvent updateGroupDidFinish(Nothing)))
        sta.Start()
    End Sub
    Public Delegate Sub removeGroupDidFinishEventHandler(ByVal value As basicResponse)
    Public Event removeGroupDidFinish As removeGroupDidFinishEventHandler
    Public Function removeGroup(ByVal companyId As String, ByVal groupId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' The path ends in "remove/" & groupId & "/", and only session values go in the query.
        Dim callReturn As String = http.callRESTfunction(http.baseURL & "groups/" & companyId & "/" & "remove" & "/" & groupId & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&deviceId=" & Uri.EscapeDataString(If(deviceId, "")) & "&locale=" & Uri.EscapeDataString(If(locale, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
        If callReturn = "" Then
            RaiseEvent removeGroupDidFinish(Nothing)
            Return New basicResponse()
        End If

        Dim jsonSerialiser As New System.Web.Script.Serialization.JavaScriptSerializer() With {.MaxJsonLength = 2147483644}
        Dim objectList As Dictionary(Of String, Object) = jsonSerialiser.DeserializeObject(callReturn)
        Dim classObject = http.deserializeDictionary(GetType(basicResponse), objectList)
        RaiseEvent removeGroupDidFinish(classObject)
        Return classObject
    End Function
    Public Sub removeGroup_async(ByVal companyId As String, ByVal groupId As String, ByVal token As String, ByVal deviceId As String, ByVal locale As String, Optional ByVal largeRequest As Boolean = False)
        ' Returns once the thread starts; removeGroupDidFinish later carries the result or
        ' Nothing.
        Dim sta As System.Threading.Thread = New System.Threading.Thread(Sub() Model.http.runAsyncCall(Sub() Me.removeGroup(companyId, groupId, token, deviceId, locale, largeRequest), Sub() RaiseEvent removeGroupDidFinish(Nothing)))
        sta.Start()
    End Sub
End Class
End Namespace
