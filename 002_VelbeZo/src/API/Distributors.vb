' Wraps the server's Distributors REST endpoints as a client: each operation is a blocking
' function that appends a path and query to baseURL, sends it through callRESTfunction, and turns
' the JSON reply into a typed response object. Every function raises a matching DidFinish event
' with that result before returning. Each _async sub runs the same function on a new thread, so
' the caller takes the result from the event instead of a return value. An empty reply gives the
' direct caller a new, default-constructed response object but gives event handlers Nothing.
Imports System.Threading
Imports System.Web.Script.Serialization
Namespace API
''' <summary>
''' Every operation has the same three members: a blocking function, a DidFinish event typed like
''' the function's result, and an _async sub that runs the function on a new thread. A new operation
''' needs all three, with the event's type matching the return type.
''' </summary>
Public Class Distributors


#Region "add"
    ''' <summary>
    ''' Insert new distributor.
    ''' </summary>
    Public Function addDistributor(ByVal token As String, ByVal name As String, ByVal mail As String, ByVal contactMails As String, ByVal CIF As String, ByVal password As String, ByVal parentDistributorId As String, ByVal logoBase64 As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' Each value goes through If(x, "") so Nothing becomes an empty string, then through
        ' Uri.EscapeDataString, so every parameter is always present in the query. For example, a
        ' name of Nothing gives "&name=", and a logo ending "a+b=" is sent as "a%2Bb%3D". Although
        ' the method is POST, all fields travel in the URL query string, so a large logo lengthens
        ' the URL itself.
        Dim resp = callRESTfunction(baseURL & "Distributors/add/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&mail=" & Uri.EscapeDataString(If(mail, "")) & "&contactMails=" & Uri.EscapeDataString(If(contactMails, "")) & "&CIF=" & Uri.EscapeDataString(If(CIF, "")) & "&password=" & Uri.EscapeDataString(If(password, "")) & "&parentDistributorId=" & Uri.EscapeDataString(If(parentDistributorId, "")) & "&logoBase64=" & Uri.EscapeDataString(If(logoBase64, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' An empty reply is not raised as an error. Handlers get Nothing, while the direct caller
        ' gets a fresh basicResponse, so testing the return value for Nothing never detects this
        ' case.
        If resp = "" Then
            RaiseEvent addDistributorDidFinish(Nothing)
            Return New basicResponse
        Else
            ' The length limit is raised near Int32.MaxValue so that long replies are not rejected
            ' by the serializer's much smaller default. DeserializeObject yields a dictionary only
            ' for a top-level JSON object; an array or scalar makes this assignment throw
            ' InvalidCastException.
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            ' deserializeDictionary builds an instance of the given type from the parsed keys.
            ' Because ret is declared As Object, the conversion to basicResponse happens at run
            ' time, when it is raised and returned.
            Dim ret As Object = deserializeDictionary(GetType(basicResponse), dic)
            ' RaiseEvent runs every attached handler on the calling thread before Return. A
            ' synchronous call therefore also notifies handlers, and an exception thrown by a
            ' handler propagates out of this function.
            RaiseEvent addDistributorDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event addDistributorDidFinish(ByVal value As basicResponse)

    Public Sub addDistributor_async(ByVal token As String, ByVal name As String, ByVal mail As String, ByVal contactMails As String, ByVal CIF As String, ByVal password As String, ByVal parentDistributorId As String, ByVal logoBase64 As String, Optional ByVal largeRequest As Boolean = False)
        ' Each call starts its own thread and discards the return value, so the result reaches the
        ' caller only through addDistributorDidFinish, raised on this new thread; UI handlers must
        ' marshal back themselves. The thread is a foreground thread, so the process keeps running
        ' until the request ends. An exception from the request or from parsing is caught by
        ' http.runAsyncCall, which raises addDistributorDidFinish with Nothing.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() addDistributor(token, name, mail, contactMails, CIF, password, parentDistributorId, logoBase64, largeRequest), Sub() RaiseEvent addDistributorDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region
#Region "update"
    ''' <summary>
    '''  Update distributor with id idDistributor.
    ''' </summary>
    Public Function updateDistributor(ByVal idDistributor As String, ByVal token As String, ByVal name As String, ByVal CIF As String, ByVal mail As String, ByVal contactMails As String, ByVal password As String, ByVal parentDistributorId As String, ByVal logoBase64 As String, ByVal enabled As String, Optional ByVal largeRequest As Boolean = False) As DistributorResponse
        ' idDistributor is appended to the path as given, without the escaping applied to the
        ' query values. For "42" the URL starts ".../Distributors/update/42/?token=". enabled is a
        ' string, so whatever text the caller passes is sent unchanged apart from escaping.
        Dim resp = callRESTfunction(baseURL & "Distributors/update/" & idDistributor & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&CIF=" & Uri.EscapeDataString(If(CIF, "")) & "&mail=" & Uri.EscapeDataString(If(mail, "")) & "&contactMails=" & Uri.EscapeDataString(If(contactMails, "")) & "&password=" & Uri.EscapeDataString(If(password, "")) & "&parentDistributorId=" & Uri.EscapeDataString(If(parentDistributorId, "")) & "&logoBase64=" & Uri.EscapeDataString(If(logoBase64, "")) & "&enabled=" & Uri.EscapeDataString(If(enabled, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        ' This follows the same empty-reply rule as addDistributor: handlers get Nothing, and the
        ' caller gets a new DistributorResponse.
        If resp = "" Then
            RaiseEvent updateDistributorDidFinish(Nothing)
            Return New DistributorResponse
        Else
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            ' Unlike add, update parses its reply as a DistributorResponse, so handlers of
            ' updateDistributorDidFinish receive that type rather than basicResponse.
            Dim ret As Object = deserializeDictionary(GetType(DistributorResponse), dic)
            RaiseEvent updateDistributorDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event updateDistributorDidFinish(ByVal value As DistributorResponse)

    Public Sub updateDistributor_async(ByVal idDistributor As String, ByVal token As String, ByVal name As String, ByVal CIF As String, ByVal mail As String, ByVal contactMails As String, ByVal password As String, ByVal parentDistributorId As String, ByVal logoBase64 As String, ByVal enabled As String, Optional ByVal largeRequest As Boolean = False)
        ' The lambdas capture this sub's ByVal parameters, so changing the caller's variables
        ' afterwards does not alter the request. The thread object is only a local, so the call
        ' cannot be joined or waited on through this sub.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() updateDistributor(idDistributor, token, name, CIF, mail, contactMails, password, parentDistributorId, logoBase64, enabled, largeRequest), Sub() RaiseEvent updateDistributorDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region
#Region "get"
    ''' <summary>
    '''  Retrieve the child distributors.
    ''' </summary>
    Public Function getDistributors(ByVal token As String, Optional ByVal largeRequest As Boolean = False) As DistributorsResponse
        ' No id is sent, only the token, so which distributors come back depends on the token
        ' alone.
        Dim resp = callRESTfunction(baseURL & "Distributors/getchild/?token=" & Uri.EscapeDataString(If(token, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        If resp = "" Then
            RaiseEvent getDistributorsDidFinish(Nothing)
            Return New DistributorsResponse
        Else
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            Dim ret As Object = deserializeDictionary(GetType(DistributorsResponse), dic)
            RaiseEvent getDistributorsDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event getDistributorsDidFinish(ByVal value As DistributorsResponse)

    Public Sub getDistributors_async(ByVal token As String, Optional ByVal largeRequest As Boolean = False)
        ' The second lambda raises getDistributorsDidFinish with Nothing, the same value an empty
        ' reply produces, so handlers cannot tell those two outcomes apart.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() getDistributors(token, largeRequest), Sub() RaiseEvent getDistributorsDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region
#Region "get distributor"
    ''' <summary>
    ''' Returns a distributor
    ''' </summary>
    ''' <returns>A distributor</returns>
    Public Function getDistributor(ByVal token As String, Optional ByVal largeRequest As Boolean = False) As DistributorResponse
        ' This uses the same token-only GET shape as getDistributors, but it targets the
        ' distributor endpoint and parses a DistributorResponse rather than a
        ' DistributorsResponse.
        Dim resp = callRESTfunction(baseURL & "Distributors/distributor/?token=" & Uri.EscapeDataString(If(token, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        If resp = "" Then
            RaiseEvent getDistributorDidFinish(Nothing)
            Return New DistributorResponse
        Else
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            Dim ret As Object = deserializeDictionary(GetType(DistributorResponse), dic)
            RaiseEvent getDistributorDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event getDistributorDidFinish(ByVal value As DistributorResponse)

    Public Sub getDistributor_async(ByVal token As String, Optional ByVal largeRequest As Boolean = False)
        ' getDistributorDidFinish is raised both here and by the blocking getDistributor. A
        ' handler attached for async results therefore also fires on synchronous calls made on the
        ' same instance.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() getDistributor(token, largeRequest), Sub() RaiseEvent getDistributorDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region
#Region "search"
    ''' <summary>
    ''' Search distributors with field equal to value
    ''' </summary>
    Public Function searchDistributors(ByVal token As String, ByVal name As String, ByVal mail As String, ByVal parentDistributor As String, ByVal passwordHash As String, ByVal passwordSalt As String, ByVal logoBase64 As String, ByVal enabled As String, ByVal other As String, Optional ByVal largeRequest As Boolean = False) As DistributorsResponse
        ' Every filter is always sent, empty ones included, because Nothing maps to "".
        ' passwordHash, passwordSalt and other travel in the query string like the rest.
        Dim resp = callRESTfunction(baseURL & "Distributors/search/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&mail=" & Uri.EscapeDataString(If(mail, "")) & "&parentDistributor=" & Uri.EscapeDataString(If(parentDistributor, "")) & "&passwordHash=" & Uri.EscapeDataString(If(passwordHash, "")) & "&passwordSalt=" & Uri.EscapeDataString(If(passwordSalt, "")) & "&logoBase64=" & Uri.EscapeDataString(If(logoBase64, "")) & "&enabled=" & Uri.EscapeDataString(If(enabled, "")) & "&other=" & Uri.EscapeDataString(If(other, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        If resp = "" Then
            RaiseEvent searchDistributorsDidFinish(Nothing)
            Return New DistributorsResponse
        Else
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            Dim ret As Object = deserializeDictionary(GetType(DistributorsResponse), dic)
            RaiseEvent searchDistributorsDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event searchDistributorsDidFinish(ByVal value As DistributorsResponse)

    Public Sub searchDistributors_async(ByVal token As String, ByVal name As String, ByVal mail As String, ByVal parentDistributor As String, ByVal passwordHash As String, ByVal passwordSalt As String, ByVal logoBase64 As String, ByVal enabled As String, ByVal other As String, Optional ByVal largeRequest As Boolean = False)
        ' The ten captured arguments are passed positionally, so their order must match
        ' searchDistributors exactly. This search uses the key parentDistributor, while add and
        ' update send parentDistributorId.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() searchDistributors(token, name, mail, parentDistributor, passwordHash, passwordSalt, logoBase64, enabled, other, largeRequest), Sub() RaiseEvent searchDistributorsDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region
#Region "remove"
    ''' <summary>
    ''' Remove distributors
    ''' </summary>
    Public Function removeDistributors(ByVal idDistributorSeparatedByComma As String, ByVal token As String, Optional ByVal largeRequest As Boolean = False) As basicResponse
        ' The comma-separated ids go straight into the path without escaping. For example, "3,7"
        ' gives ".../Distributors/remove/3,7/?token=...", and an empty string gives
        ' ".../remove//?token=...".
        Dim resp = callRESTfunction(baseURL & "Distributors/remove/" & idDistributorSeparatedByComma & "/?token=" & Uri.EscapeDataString(If(token, "")) & "", "POST", "", Nothing, True, 0, largeRequest)

        If resp = "" Then
            RaiseEvent removeDistributorsDidFinish(Nothing)
            Return New basicResponse
        Else
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            Dim ret As Object = deserializeDictionary(GetType(basicResponse), dic)
            RaiseEvent removeDistributorsDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event removeDistributorsDidFinish(ByVal value As basicResponse)

    Public Sub removeDistributors_async(ByVal idDistributorSeparatedByComma As String, ByVal token As String, Optional ByVal largeRequest As Boolean = False)
        ' The id list string is captured as passed. Success or an empty reply surfaces only
        ' through removeDistributorsDidFinish, carrying a basicResponse or Nothing.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() removeDistributors(idDistributorSeparatedByComma, token, largeRequest), Sub() RaiseEvent removeDistributorsDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region
#Region "Get yearly signature count"
    ''' <summary>
    ''' Get number of signatures per year of a distributor.
    ''' </summary>
    Public Function getYearlySignatureCount(ByVal idDistributor As String, ByVal token As String, ByVal year As String, Optional ByVal largeRequest As Boolean = False) As ListOfIntegerResponse
        ' idDistributor goes into the path unescaped, while year is a string that is only escaped,
        ' so it is sent as the caller wrote it. The reply is parsed into a ListOfIntegerResponse.
        Dim resp = callRESTfunction(baseURL & "Distributors/yearlySignatureCount/" & idDistributor & "/?token=" & Uri.EscapeDataString(If(token, "")) & "&year=" & Uri.EscapeDataString(If(year, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        If resp = "" Then
            RaiseEvent getYearlySignatureCountDidFinish(Nothing)
            Return New ListOfIntegerResponse
        Else
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            Dim ret As Object = deserializeDictionary(GetType(ListOfIntegerResponse), dic)
            RaiseEvent getYearlySignatureCountDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event getYearlySignatureCountDidFinish(ByVal value As ListOfIntegerResponse)

    Public Sub getYearlySignatureCount_async(ByVal idDistributor As String, ByVal token As String, ByVal year As String, Optional ByVal largeRequest As Boolean = False)
        ' Results reach the caller only through getYearlySignatureCountDidFinish. The blocking
        ' function's return value is discarded on the worker thread.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() getYearlySignatureCount(idDistributor, token, year, largeRequest), Sub() RaiseEvent getYearlySignatureCountDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region
#Region "Get total signature count"
    ''' <summary>
    ''' Get total number of signatures of a distributor.
    ''' </summary>
    Public Function getTotalSignatureCount(ByVal idDistributor As String, ByVal token As String, Optional ByVal largeRequest As Boolean = False) As integerResponse
        ' This is the same URL shape as the yearly count without the year parameter. An empty
        ' reply gives the caller a new integerResponse rather than Nothing.
        Dim resp = callRESTfunction(baseURL & "Distributors/totalSignatureCount/" & idDistributor & "/?token=" & Uri.EscapeDataString(If(token, "")) & "", "GET", "", Nothing, True, 0, largeRequest)

        If resp = "" Then
            RaiseEvent getTotalSignatureCountDidFinish(Nothing)
            Return New integerResponse
        Else
            Dim dic As Dictionary(Of String, Object) = New JavaScriptSerializer With {.MaxJsonLength = Int32.MaxValue - 3}.DeserializeObject(resp)

            ' As in the other operations, ret is Object, so a reply that deserializeDictionary
            ' cannot turn into an integerResponse fails at run time here rather than at compile
            ' time.
            Dim ret As Object = deserializeDictionary(GetType(integerResponse), dic)
            RaiseEvent getTotalSignatureCountDidFinish(ret)
            Return ret

        End If

    End Function
    Public Event getTotalSignatureCountDidFinish(ByVal value As integerResponse)

    Public Sub getTotalSignatureCount_async(ByVal idDistributor As String, ByVal token As String, Optional ByVal largeRequest As Boolean = False)
        ' A new thread is created on every call with no limit, so many calls in a row each start
        ' their own thread.
        Dim th As System.Threading.Thread = New System.Threading.Thread(Sub() http.runAsyncCall(Sub() getTotalSignatureCount(idDistributor, token, largeRequest), Sub() RaiseEvent getTotalSignatureCountDidFinish(Nothing)))
        th.Start()
    End Sub
#End Region

End Class
End Namespace
