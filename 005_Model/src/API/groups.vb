Imports Model.bs
Imports System.Web.Script.Serialization
Imports System.Threading
Imports Model.API.helpers


Namespace API

''' <summary>
''' Wraps four REST calls for a company's groups: list, add, update and remove. Each call has a
''' blocking function and an _async sub that runs that function on a new thread. The blocking
''' function builds a URL from http.baseURL and percent-encoded values, calls http.callRESTfunction,
''' parses the JSON and maps it onto a response type with http.deserializeDictionary. The function
''' raises its own ...DidFinish event before returning, so subscribers are told about synchronous
''' calls too. No state is kept between calls.
''' </summary>
Public Class groups

#Region "getGroupsFromCompany"
    ''' <summary>
    ''' Carries the parsed list, or Nothing when the response text is empty. After an _async start
    ''' it is raised on the worker thread, not the caller's.
    ''' </summary>
    Public Event getGroupsFromCompanyDidFinish(value As groupListResponse)
    Public Sub getGroupsFromCompany_async(companyId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False)
        ' Each call gets its own foreground thread, which keeps the process alive until the
        ' request ends. http.runAsyncCall receives the work and a second lambda that raises the
        ' event with Nothing. The work raises the event itself with the real result.
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.getGroupsFromCompany(companyId, token, deviceId, locale, largeRequest), Sub() RaiseEvent getGroupsFromCompanyDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function getGroupsFromCompany(companyId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False) As groupListResponse
        ' For companyId "7", token "t", deviceId "d" and locale "en", the URL is baseURL &
        ' "groups/7/?token=t&deviceId=d&locale=en".
        Dim sJson = http.callRESTfunction(http.baseURL & "groups/" & encodeParam(companyId) & "/" & "?token=" & encodeParam(token) & "&deviceId=" & encodeParam(deviceId) & "&locale=" & encodeParam(locale), "GET", "", Nothing, True, 0, largeRequest)
        ' Empty text splits the outcome: subscribers get Nothing, but the direct caller gets a
        ' new, unfilled groupListResponse rather than Nothing.
        If sJson = "" Then RaiseEvent getGroupsFromCompanyDidFinish(Nothing) : Return New groupListResponse
        ' MaxJsonLength is raised far above the serializer's default so that large lists are not
        ' rejected. DeserializeObject yields a Dictionary(Of String, Object) only for a top-level
        ' JSON object, so any other shape throws on this conversion.
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(groupListResponse), oReturn)
        RaiseEvent getGroupsFromCompanyDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

#Region "addGroupToCompany"
    Public Event addGroupToCompanyDidFinish(value As basicResponse)
    Public Sub addGroupToCompany_async(companyId As String, token As String, deviceId As String, locale As String, name As String, description As String, Optional largeRequest As Boolean = False)
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.addGroupToCompany(companyId, token, deviceId, locale, name, description, largeRequest), Sub() RaiseEvent addGroupToCompanyDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function addGroupToCompany(companyId As String, token As String, deviceId As String, locale As String, name As String, description As String, Optional largeRequest As Boolean = False) As basicResponse
        ' Name and description go in the query string although the verb is POST, and the body
        ' argument stays empty.
        Dim sJson = http.callRESTfunction(http.baseURL & "groups/" & encodeParam(companyId) & "/add/" & "?token=" & encodeParam(token) & "&deviceId=" & encodeParam(deviceId) & "&locale=" & encodeParam(locale) & "&name=" & encodeParam(name) & "&description=" & encodeParam(description), "POST", "", Nothing, True, 0, largeRequest)
        If sJson = "" Then RaiseEvent addGroupToCompanyDidFinish(Nothing) : Return New basicResponse
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(basicResponse), oReturn)
        RaiseEvent addGroupToCompanyDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

#Region "updateGroup"
    Public Event updateGroupDidFinish(value As basicResponse)
    Public Sub updateGroup_async(companyId As String, groupId As String, token As String, deviceId As String, locale As String, name As String, description As String, memberIdsSeparatedByComma As String, Optional largeRequest As Boolean = False)
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.updateGroup(companyId, groupId, token, deviceId, locale, name, description, memberIdsSeparatedByComma, largeRequest), Sub() RaiseEvent updateGroupDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function updateGroup(companyId As String, groupId As String, token As String, deviceId As String, locale As String, name As String, description As String, memberIdsSeparatedByComma As String, Optional largeRequest As Boolean = False) As basicResponse
        ' The member list is sent as one value, and encodeParam turns "3,5" into "3%2C5" so the
        ' commas stay inside that value.
        Dim sJson = http.callRESTfunction(http.baseURL & "groups/" & encodeParam(companyId) & "/update/" & encodeParam(groupId) & "/?token=" & encodeParam(token) & "&deviceId=" & encodeParam(deviceId) & "&locale=" & encodeParam(locale) & "&name=" & encodeParam(name) & "&description=" & encodeParam(description) & "&memberIdsSeparatedByComma=" & encodeParam(memberIdsSeparatedByComma), "POST", "", Nothing, True, 0, largeRequest)
        If sJson = "" Then RaiseEvent updateGroupDidFinish(Nothing) : Return New basicResponse
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(basicResponse), oReturn)
        RaiseEvent updateGroupDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

#Region "removeGroup"
    Public Event removeGroupDidFinish(value As basicResponse)
    Public Sub removeGroup_async(companyId As String, groupId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False)
        Dim oThread As New Threading.Thread(Sub() http.runAsyncCall(Sub() Me.removeGroup(companyId, groupId, token, deviceId, locale, largeRequest), Sub() RaiseEvent removeGroupDidFinish(Nothing)))
        oThread.Start()
    End Sub
    Public Function removeGroup(companyId As String, groupId As String, token As String, deviceId As String, locale As String, Optional largeRequest As Boolean = False) As basicResponse
        ' groupId is a path segment, as in groups/7/remove/12/?token=t, and it is encoded the same
        ' way as the query values.
        Dim sJson = http.callRESTfunction(http.baseURL & "groups/" & encodeParam(companyId) & "/remove/" & encodeParam(groupId) & "/?token=" & encodeParam(token) & "&deviceId=" & encodeParam(deviceId) & "&locale=" & encodeParam(locale), "POST", "", Nothing, True, 0, largeRequest)
        If sJson = "" Then RaiseEvent removeGroupDidFinish(Nothing) : Return New basicResponse
        Dim oReturn As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(sJson)
        Dim oReturned = http.deserializeDictionary(GetType(basicResponse), oReturn)
        RaiseEvent removeGroupDidFinish(oReturned)
        Return oReturned
    End Function
#End Region

    ''' <summary>
    ''' Nothing becomes "", so the key is still sent (as "name=") instead of EscapeDataString
    ''' throwing. Other text is percent-encoded, so "a b&amp;c" becomes "a%20b%26c" and an &amp; or
    ''' = inside a value cannot break the query.
    ''' </summary>
    Private Shared Function encodeParam(value As String) As String
        If value Is Nothing Then Return ""
        Return System.Uri.EscapeDataString(value)
    End Function


End Class

End Namespace
