Imports System.Web.Script.Serialization
Imports Model

Namespace API
    Public Class Login
        ''' <summary>
        ''' Raised once per tokenIsValid call: with the parsed tokenResponse, or with Nothing when
        ''' the service returned an empty body.
        ''' </summary>
        Public Event tokenIsValidDidFinish(value As tokenResponse)
        ''' <summary>
        ''' Blocking call: it builds the URL, performs the GET, parses the JSON reply into a
        ''' tokenResponse, raises tokenIsValidDidFinish and returns the same object.
        ''' </summary>
        Public Function tokenIsValid(ByVal token As String, Optional largeRequest As Boolean = False) As tokenResponse

            ' If(token, "") turns Nothing into an empty string, because Uri.EscapeDataString
            ' throws on Nothing; escaping keeps reserved characters out of the query, e.g. "a b&c"
            ' becomes "a%20b%26c".
            Dim url = http.baseURL + "Login/token/?token=" + Uri.EscapeDataString(If(token, "")) + ""

            ' Every argument except largeRequest is fixed here and matches the other endpoints in
            ' this class; largeRequest is passed through unchanged from the caller.
            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' The VB = operator treats Nothing as "", so a Nothing result also takes this
            ' early-exit branch.
            If result = "" Then
                ' Event handlers receive Nothing here, while the direct caller gets a newly
                ' constructed default tokenResponse on the next line; code that needs to tell "no
                ' reply" from "empty reply" must listen to the event.
                RaiseEvent tokenIsValidDidFinish(Nothing)
                Return New tokenResponse()
            End If

            Dim jss As New JavaScriptSerializer()
            ' Raises the serializer's default maximum input length to just under Int32.MaxValue,
            ' so long replies are parsed instead of rejected.
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            ' DeserializeObject yields a Dictionary(Of String, Object) for a top-level JSON
            ' object; a reply whose top level is an array or a scalar fails this implicit
            ' conversion and throws, so neither the event nor the return below is reached.
            deserializedResult = jss.DeserializeObject(result)

            ' http.deserializeDictionary maps the parsed key/value pairs onto a new instance of
            ' the requested type.
            Dim obj = http.deserializeDictionary(GetType(tokenResponse), deserializedResult)

            ' VB raises events synchronously, so every handler runs on this thread and finishes
            ' before the caller receives the return value.
            RaiseEvent tokenIsValidDidFinish(obj)
            Return obj

        End Function
        Public Sub tokenIsValid_async(ByVal token As String, Optional largeRequest As Boolean = False)

            ' The new thread passes runAsyncCall two delegates: the blocking call, which raises
            ' the event itself, and a fallback that raises the event with Nothing.
            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() tokenIsValid(token, largeRequest), Sub() RaiseEvent tokenIsValidDidFinish(Nothing)))
            ' The sub returns as soon as the thread starts and gives no value back, so handlers
            ' must be attached before calling it, or a fast reply can fire the event before anyone
            ' listens.
            t.Start()

        End Sub

        ''' <summary>
        ''' Carries a stringResponse from requestToken, or Nothing when the body was empty.
        ''' </summary>
        Public Event requestTokenDidFinish(value As stringResponse)
        Public Function requestToken(ByVal mail As String, ByVal password As String, Optional largeRequest As Boolean = False) As stringResponse

            ' Both mail and password are null-guarded and escaped separately, so a password such
            ' as "p@ss&x=1" travels as "p%40ss%26x%3D1" and cannot add extra query parameters.
            Dim url = http.baseURL + "Login/request/?mail=" + Uri.EscapeDataString(If(mail, "")) + "&password=" + Uri.EscapeDataString(If(password, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' Empty-body handling is the same as in tokenIsValid: the event gets Nothing and the
            ' caller gets a default stringResponse.
            If result = "" Then
                RaiseEvent requestTokenDidFinish(Nothing)
                Return New stringResponse()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            ' The reply is mapped onto stringResponse, the same type requestDistributorToken
            ' returns.
            Dim obj = http.deserializeDictionary(GetType(stringResponse), deserializedResult)

            RaiseEvent requestTokenDidFinish(obj)
            Return obj

        End Function
        Public Sub requestToken_async(ByVal mail As String, ByVal password As String, Optional largeRequest As Boolean = False)

            ' mail and password are captured by the lambdas at call time; the thread uses those
            ' values, not later changes to the caller's variables.
            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() requestToken(mail, password, largeRequest), Sub() RaiseEvent requestTokenDidFinish(Nothing)))
            t.Start()

        End Sub


        Public Event requestDistributorTokenDidFinish(value As stringResponse)
        ''' <summary>
        ''' Same request shape as requestToken, but against the request/distributor path; both
        ''' return stringResponse and share nothing but the http helpers.
        ''' </summary>
        Public Function requestDistributorToken(ByVal mail As String, ByVal password As String, Optional largeRequest As Boolean = False) As stringResponse

            ' Both query values are escaped the same way as in requestToken, with Nothing sent as
            ' an empty value.
            Dim url = http.baseURL + "Login/request/distributor/?mail=" + Uri.EscapeDataString(If(mail, "")) + "&password=" + Uri.EscapeDataString(If(password, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' On an empty body the event carries Nothing while the return value is a default
            ' stringResponse.
            If result = "" Then
                RaiseEvent requestDistributorTokenDidFinish(Nothing)
                Return New stringResponse()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(stringResponse), deserializedResult)

            RaiseEvent requestDistributorTokenDidFinish(obj)
            Return obj

        End Function
        Public Sub requestDistributorToken_async(ByVal mail As String, ByVal password As String, Optional largeRequest As Boolean = False)

            ' Like the other _async subs, it starts one new thread per call; concurrent calls are
            ' not serialized here, so their events can arrive in any order.
            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() requestDistributorToken(mail, password, largeRequest), Sub() RaiseEvent requestDistributorTokenDidFinish(Nothing)))
            t.Start()

        End Sub


        Public Event recoverPasswordDidFinish(value As basicResponse)
        ''' <summary>
        ''' Sends only the mail address and parses the reply into a basicResponse.
        ''' </summary>
        Public Function recoverPassword(ByVal mail As String, Optional largeRequest As Boolean = False) As basicResponse

            Dim url = http.baseURL + "Login/recoverpassword/?mail=" + Uri.EscapeDataString(If(mail, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' An empty body returns a default basicResponse; only event listeners see Nothing.
            If result = "" Then
                RaiseEvent recoverPasswordDidFinish(Nothing)
                Return New basicResponse()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(basicResponse), deserializedResult)

            RaiseEvent recoverPasswordDidFinish(obj)
            Return obj

        End Function
        Public Sub recoverPassword_async(ByVal mail As String, Optional largeRequest As Boolean = False)

            ' The fallback delegate raises recoverPasswordDidFinish with Nothing, the same value
            ' an empty body produces.
            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() recoverPassword(mail, largeRequest), Sub() RaiseEvent recoverPasswordDidFinish(Nothing)))
            t.Start()

        End Sub


        Public Event fooDummy3DidFinish(value As DistributorOtherInfo)
        ''' <summary>
        ''' Follows the same single-parameter pattern as the methods below: the foo value is escaped
        ''' into the query under the fooDummy3 path and the reply is parsed into a
        ''' DistributorOtherInfo.
        ''' </summary>
        Public Function fooDummy3(ByVal foo As String, Optional largeRequest As Boolean = False) As DistributorOtherInfo

            Dim url = http.baseURL + "Login/fooDummy3/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' On an empty body the event carries Nothing and the caller gets a default
            ' DistributorOtherInfo.
            If result = "" Then
                RaiseEvent fooDummy3DidFinish(Nothing)
                Return New DistributorOtherInfo()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(DistributorOtherInfo), deserializedResult)

            RaiseEvent fooDummy3DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy3_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            ' The result reaches the caller only through fooDummy3DidFinish.
            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy3(foo, largeRequest), Sub() RaiseEvent fooDummy3DidFinish(Nothing)))
            t.Start()

        End Sub


        Public Event fooDummy4DidFinish(value As Token)
        ''' <summary>
        ''' Parses the fooDummy4 reply into a Token; the URL, request options and JSON limit match
        ''' fooDummy3.
        ''' </summary>
        Public Function fooDummy4(ByVal foo As String, Optional largeRequest As Boolean = False) As Token

            Dim url = http.baseURL + "Login/fooDummy4/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' On an empty body the caller gets a default Token; handlers see Nothing.
            If result = "" Then
                RaiseEvent fooDummy4DidFinish(Nothing)
                Return New Token()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(Token), deserializedResult)

            RaiseEvent fooDummy4DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy4_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            ' Handlers for fooDummy4DidFinish run on the thread the work runs on, not on the
            ' thread that called this sub.
            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy4(foo, largeRequest), Sub() RaiseEvent fooDummy4DidFinish(Nothing)))
            t.Start()

        End Sub


        Public Event fooDummy5DidFinish(value As SignedDocumentHash)
        ''' <summary>
        ''' Same pattern, with the reply parsed into a SignedDocumentHash.
        ''' </summary>
        Public Function fooDummy5(ByVal foo As String, Optional largeRequest As Boolean = False) As SignedDocumentHash

            Dim url = http.baseURL + "Login/fooDummy5/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' An empty body gives handlers Nothing and the caller a default SignedDocumentHash.
            If result = "" Then
                RaiseEvent fooDummy5DidFinish(Nothing)
                Return New SignedDocumentHash()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(SignedDocumentHash), deserializedResult)

            RaiseEvent fooDummy5DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy5_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy5(foo, largeRequest), Sub() RaiseEvent fooDummy5DidFinish(Nothing)))
            t.Start()

        End Sub

        Public Event fooDummy6DidFinish(value As formulariosPacienteObj)
        ''' <summary>
        ''' Same pattern, parsing into a formulariosPacienteObj.
        ''' </summary>
        Public Function fooDummy6(ByVal foo As String, Optional largeRequest As Boolean = False) As formulariosPacienteObj

            Dim url = http.baseURL + "Login/fooDummy6/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' As elsewhere, a Nothing or empty body ends here without touching the serializer.
            If result = "" Then
                RaiseEvent fooDummy6DidFinish(Nothing)
                Return New formulariosPacienteObj()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(formulariosPacienteObj), deserializedResult)

            RaiseEvent fooDummy6DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy6_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy6(foo, largeRequest), Sub() RaiseEvent fooDummy6DidFinish(Nothing)))
            t.Start()

        End Sub

        Public Event fooDummy7DidFinish(value As formulario)
        ''' <summary>
        ''' Same pattern, parsing into a formulario.
        ''' </summary>
        Public Function fooDummy7(ByVal foo As String, Optional largeRequest As Boolean = False) As formulario

            Dim url = http.baseURL + "Login/fooDummy7/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' An empty body returns a default formulario; the event carries Nothing.
            If result = "" Then
                RaiseEvent fooDummy7DidFinish(Nothing)
                Return New formulario()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(formulario), deserializedResult)

            RaiseEvent fooDummy7DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy7_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy7(foo, largeRequest), Sub() RaiseEvent fooDummy7DidFinish(Nothing)))
            t.Start()

        End Sub

        Public Event fooDummy8DidFinish(value As respuestas)
        ''' <summary>
        ''' Same pattern, parsing into a respuestas.
        ''' </summary>
        Public Function fooDummy8(ByVal foo As String, Optional largeRequest As Boolean = False) As respuestas

            Dim url = http.baseURL + "Login/fooDummy8/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            If result = "" Then
                RaiseEvent fooDummy8DidFinish(Nothing)
                Return New respuestas()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            ' A non-object top-level reply throws here, as in tokenIsValid.
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(respuestas), deserializedResult)

            RaiseEvent fooDummy8DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy8_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy8(foo, largeRequest), Sub() RaiseEvent fooDummy8DidFinish(Nothing)))
            t.Start()

        End Sub

        Public Event fooDummy9DidFinish(value As camposFormulario)
        ''' <summary>
        ''' Same pattern, parsing into a camposFormulario.
        ''' </summary>
        Public Function fooDummy9(ByVal foo As String, Optional largeRequest As Boolean = False) As camposFormulario

            Dim url = http.baseURL + "Login/fooDummy9/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' An empty body returns a default camposFormulario; handlers see Nothing.
            If result = "" Then
                RaiseEvent fooDummy9DidFinish(Nothing)
                Return New camposFormulario()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(camposFormulario), deserializedResult)

            RaiseEvent fooDummy9DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy9_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy9(foo, largeRequest), Sub() RaiseEvent fooDummy9DidFinish(Nothing)))
            t.Start()

        End Sub

        Public Event fooDummy10DidFinish(value As Tablet)
        ''' <summary>
        ''' Same pattern, parsing into a Tablet; largeRequest is again the only request option the
        ''' caller controls.
        ''' </summary>
        Public Function fooDummy10(ByVal foo As String, Optional largeRequest As Boolean = False) As Tablet

            Dim url = http.baseURL + "Login/fooDummy10/?foo=" + Uri.EscapeDataString(If(foo, "")) + ""

            Dim result = http.callRESTfunction(url, "GET", "", Nothing, True, 0, largeRequest)

            ' An empty body gives the caller a default Tablet and the event Nothing.
            If result = "" Then
                RaiseEvent fooDummy10DidFinish(Nothing)
                Return New Tablet()
            End If

            Dim jss As New JavaScriptSerializer()
            jss.MaxJsonLength = Int32.MaxValue - 3
            Dim deserializedResult As Dictionary(Of String, Object)
            deserializedResult = jss.DeserializeObject(result)

            Dim obj = http.deserializeDictionary(GetType(Tablet), deserializedResult)

            RaiseEvent fooDummy10DidFinish(obj)
            Return obj

        End Function
        Public Sub fooDummy10_async(ByVal foo As String, Optional largeRequest As Boolean = False)

            ' Each call starts its own thread; no thread is reused or joined, and no reference to
            ' it is kept.
            Dim t As New Threading.Thread(Sub() http.runAsyncCall(Sub() fooDummy10(foo, largeRequest), Sub() RaiseEvent fooDummy10DidFinish(Nothing)))
            t.Start()

        End Sub

    End Class
End Namespace
