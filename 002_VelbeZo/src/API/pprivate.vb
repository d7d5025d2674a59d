' Wraps the remote "pprivate" HTTP endpoints for signing documents and forms, reading PDF
' metadata, downloading files and managing tablets, each as a blocking function paired with an
' _async sub. Each function builds a URL from http.baseURL with its query values percent-encoded
' and sends it through http.callRESTfunction or http.downloadStream. JSON replies are parsed with
' JavaScriptSerializer and then mapped by http.deserializeDictionary onto a typed response, and
' the matching DidFinish event is raised before the value is returned. The _async subs only start
' a new thread that runs the blocking function, so their results arrive solely through the event,
' raised on that worker thread. The class holds no fields, and each call creates its own
' serializer.
Imports System.Web
Imports System.IO
Namespace API
''' <summary>
''' With no instance fields, one instance can serve several calls at once, but every handler on an
''' event sees the result of every call of that kind, with nothing to tell which call it came from.
''' </summary>
Public Class pprivate
''' <summary>
''' Raised once per call, with the parsed result or with Nothing on an empty reply. RaiseEvent runs
''' handlers on the raising thread, so handlers for _async calls run on the worker thread and must
''' marshal to a UI thread themselves.
''' </summary>
Public Event checkDocumentPendingSignDidFinish(ByVal value As stringResponse)
''' <summary>
''' Returns at once. The thread is neither joined nor stored, so it cannot be awaited or cancelled
''' from here. The second lambda given to http.runAsyncCall raises the event with Nothing, and it is
''' the only way that helper can report to handlers.
''' </summary>
Public Sub checkDocumentPendingSign_async(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() checkDocumentPendingSign(token, tabletName, largeRequest), Sub() RaiseEvent checkDocumentPendingSignDidFinish(Nothing)))
    thread.Start()
End Sub
''' <summary>
''' The blocking call behind the async sub. When called directly, it still raises the event, on the
''' caller's own thread, before returning.
''' </summary>
Function checkDocumentPendingSign(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As stringResponse
      ' If(..., "") turns a Nothing argument into an empty value because Uri.EscapeDataString
      ' throws on Nothing. For example, token "a b" and tabletName "T1" give
      ' ".../checkDocumentPendingSign/?token=a%20b&tabletName=T1" as a GET with an empty body.
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/checkDocumentPendingSign/?token=" & Uri.EscapeDataString(If(token, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      ' In Visual Basic this comparison is also true when response is Nothing, so a missing reply
      ' and an empty reply both take this branch.
      If response = "" Then
      RaiseEvent checkDocumentPendingSignDidFinish(Nothing)
      ' The caller gets a new default stringResponse while the event gets Nothing. A caller that
      ' only tests the return value for Nothing will therefore not notice the failure.
      Return New stringResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      ' Raises the serializer's length cap far above its default, so a very long reply is parsed
      ' instead of throwing InvalidOperationException for its size.
      json_serializer.MaxJsonLength = 2147483644
      ' No exception is caught in this function. Text that is not valid JSON propagates to the
      ' synchronous caller with no event raised; on the _async path http.runAsyncCall catches it
      ' and raises the event with Nothing.
      Dim Dictionary = json_serializer.DeserializeObject(response)
      ' For a JSON object, DeserializeObject yields a string-keyed dictionary. That dictionary and
      ' the target type go to http.deserializeDictionary, and its result is what both the event
      ' and the caller receive.
      Dim output = http.deserializeDictionary(GetType(stringResponse),Dictionary)
      ' Raising before returning means a synchronous caller gets the value only after every
      ' handler has finished.
      RaiseEvent checkDocumentPendingSignDidFinish(output)
      Return CType(output, stringResponse)
      
End Function
''' <summary>
''' Carries a formResponse where the document check carries a stringResponse, so handlers for the
''' two checks take different types.
''' </summary>
Public Event checkFormPendingSignDidFinish(ByVal value As formResponse)
Public Sub checkFormPendingSign_async(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() checkFormPendingSign(token, tabletName, largeRequest), Sub() RaiseEvent checkFormPendingSignDidFinish(Nothing)))
    thread.Start()
End Sub
''' <summary>
''' Same flow as checkDocumentPendingSign against the checkFormPendingSign endpoint. On an empty
''' reply, the caller receives a new formResponse and the event receives Nothing.
''' </summary>
Function checkFormPendingSign(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As formResponse
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/checkFormPendingSign/?token=" & Uri.EscapeDataString(If(token, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent checkFormPendingSignDidFinish(Nothing)
      Return New formResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(formResponse),Dictionary)
      RaiseEvent checkFormPendingSignDidFinish(output)
      Return CType(output, formResponse)
      
End Function
Public Event signDocumentDidFinish(ByVal value As basicResponse)
''' <summary>
''' The lambda captures these ByVal parameters when the sub is called, so reassigning the caller's
''' variables afterwards does not change the request the thread sends.
''' </summary>
Public Sub signDocument_async(ByVal token As String, ByVal name As String, ByVal xCoordinatesSeparatedByComma As String, ByVal yCoordinatesSeparatedByComma As String, ByVal pageNumbersSeparatedByComma As String, ByVal signatureWidth As String, ByVal signatureHeight As String, ByVal tabletName As String, ByVal postStream As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() signDocument(token, name, xCoordinatesSeparatedByComma, yCoordinatesSeparatedByComma, pageNumbersSeparatedByComma, signatureWidth, signatureHeight, tabletName, postStream, largeRequest), Sub() RaiseEvent signDocumentDidFinish(Nothing)))
    thread.Start()
End Sub
''' <summary>
''' Each comma-separated list is escaped as a single value, so an x list of "100,200" is sent as
''' xCoordinatesSeparatedByComma=100%2C200. The order of the parameters here differs from the order
''' of the values in the URL only in where tabletName falls.
''' </summary>
Function signDocument(ByVal token As String, ByVal name As String, ByVal xCoordinatesSeparatedByComma As String, ByVal yCoordinatesSeparatedByComma As String, ByVal pageNumbersSeparatedByComma As String, ByVal signatureWidth As String, ByVal signatureHeight As String, ByVal tabletName As String, ByVal postStream As String, Optional largeRequest As Boolean = False) As basicResponse
      ' Every argument goes into the query string percent-encoded, so an ampersand inside a name
      ' stays part of it. The document body goes separately as postStream in the POST.
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/signDocument/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&xCoordinatesSeparatedByComma=" & Uri.EscapeDataString(If(xCoordinatesSeparatedByComma, "")) & "&yCoordinatesSeparatedByComma=" & Uri.EscapeDataString(If(yCoordinatesSeparatedByComma, "")) & "&pageNumbersSeparatedByComma=" & Uri.EscapeDataString(If(pageNumbersSeparatedByComma, "")) & "&signatureWidth=" & Uri.EscapeDataString(If(signatureWidth, "")) & "&signatureHeight=" & Uri.EscapeDataString(If(signatureHeight, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "POST", postStream, Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent signDocumentDidFinish(Nothing)
      ' A new basicResponse comes back on an empty reply even though the POST was sent, so the
      ' return value alone does not show whether the signing was received.
      Return New basicResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(basicResponse),Dictionary)
      RaiseEvent signDocumentDidFinish(output)
      Return CType(output, basicResponse)
      
End Function
Public Event signFormDidFinish(ByVal value As basicResponse)
''' <summary>
''' Same threading pattern as signDocument_async, with eight values captured instead of ten.
''' </summary>
Public Sub signForm_async(ByVal token As String, ByVal xCoordinatesSeparatedByComma As String, ByVal yCoordinatesSeparatedByComma As String, ByVal signatureWidth As String, ByVal signatureHeight As String, ByVal tabletName As String, ByVal postStream As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() signForm(token, xCoordinatesSeparatedByComma, yCoordinatesSeparatedByComma, signatureWidth, signatureHeight, tabletName, postStream, largeRequest), Sub() RaiseEvent signFormDidFinish(Nothing)))
    thread.Start()
End Sub
''' <summary>
''' Like signDocument but without name or a page list. The URL carries only the token, coordinates,
''' signature size and tabletName, and postStream again goes as the POST body.
''' </summary>
Function signForm(ByVal token As String, ByVal xCoordinatesSeparatedByComma As String, ByVal yCoordinatesSeparatedByComma As String, ByVal signatureWidth As String, ByVal signatureHeight As String, ByVal tabletName As String, ByVal postStream As String, Optional largeRequest As Boolean = False) As basicResponse
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/signForm/?token=" & Uri.EscapeDataString(If(token, "")) & "&xCoordinatesSeparatedByComma=" & Uri.EscapeDataString(If(xCoordinatesSeparatedByComma, "")) & "&yCoordinatesSeparatedByComma=" & Uri.EscapeDataString(If(yCoordinatesSeparatedByComma, "")) & "&signatureWidth=" & Uri.EscapeDataString(If(signatureWidth, "")) & "&signatureHeight=" & Uri.EscapeDataString(If(signatureHeight, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "POST", postStream, Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent signFormDidFinish(Nothing)
      Return New basicResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(basicResponse),Dictionary)
      RaiseEvent signFormDidFinish(output)
      Return CType(output, basicResponse)
      
End Function
Public Event getPDFMetadataDidFinish(ByVal value As pdfMetadataResponse)
''' <summary>
''' Three text values plus largeRequest are passed through unchanged to getPDFMetadata on the new
''' thread.
''' </summary>
Public Sub getPDFMetadata_async(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() getPDFMetadata(token, name, tabletName, largeRequest), Sub() RaiseEvent getPDFMetadataDidFinish(Nothing)))
    thread.Start()
End Sub
Function getPDFMetadata(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As pdfMetadataResponse
      ' The path is lowercase pdfmetadata, and setFixedCoordinates uses pdfmetadata/setcoordinates
      ' beneath it. A name of "doc 1.pdf" is sent as name=doc%201.pdf.
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/pdfmetadata/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent getPDFMetadataDidFinish(Nothing)
      Return New pdfMetadataResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(pdfMetadataResponse),Dictionary)
      RaiseEvent getPDFMetadataDidFinish(output)
      Return CType(output, pdfMetadataResponse)
      
End Function
Public Event getFormPDFMetadataDidFinish(ByVal value As pdfMetadataResponse)
Public Sub getFormPDFMetadata_async(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() getFormPDFMetadata(token, tabletName, largeRequest), Sub() RaiseEvent getFormPDFMetadataDidFinish(Nothing)))
    thread.Start()
End Sub
''' <summary>
''' Returns the same pdfMetadataResponse type as getPDFMetadata but takes no name and calls
''' formpdfmetadata instead.
''' </summary>
Function getFormPDFMetadata(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As pdfMetadataResponse
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/formpdfmetadata/?token=" & Uri.EscapeDataString(If(token, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent getFormPDFMetadataDidFinish(Nothing)
      Return New pdfMetadataResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(pdfMetadataResponse),Dictionary)
      RaiseEvent getFormPDFMetadataDidFinish(output)
      Return CType(output, pdfMetadataResponse)
      
End Function
Public Event setFixedCoordinatesDidFinish(ByVal value As basicResponse)
''' <summary>
''' x, y and page are strings here, so nothing numeric is checked before the request is sent.
''' </summary>
Public Sub setFixedCoordinates_async(ByVal token As String, ByVal x As String, ByVal y As String, ByVal page As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() setFixedCoordinates(token, x, y, page, largeRequest), Sub() RaiseEvent setFixedCoordinatesDidFinish(Nothing)))
    thread.Start()
End Sub
''' <summary>
''' Values go out as typed. x "12.5" is sent as x=12.5 because digits and dots are not escaped,
''' while a Nothing page becomes page= with no value.
''' </summary>
Function setFixedCoordinates(ByVal token As String, ByVal x As String, ByVal y As String, ByVal page As String, Optional largeRequest As Boolean = False) As basicResponse
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/pdfmetadata/setcoordinates/?token=" & Uri.EscapeDataString(If(token, "")) & "&x=" & Uri.EscapeDataString(If(x, "")) & "&y=" & Uri.EscapeDataString(If(y, "")) & "&page=" & Uri.EscapeDataString(If(page, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent setFixedCoordinatesDidFinish(Nothing)
      Return New basicResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(basicResponse),Dictionary)
      RaiseEvent setFixedCoordinatesDidFinish(output)
      Return CType(output, basicResponse)
      
End Function
''' <summary>
''' The event hands over the stream itself. On the _async path the return value is dropped, so the
''' handler is the only holder outside this class and must close the stream.
''' </summary>
Public Event downloadDocumentDidFinish(ByVal value As IO.Stream)
Public Sub downloadDocument_async(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    ' Unlike the JSON calls, the thread runs downloadDocument directly, with no http.runAsyncCall
    ' wrapper and no fallback lambda.
    Dim thread As New Threading.Thread(Sub() downloadDocument(token, name, tabletName, largeRequest))
    thread.Start()
End Sub
Function downloadDocument(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As IO.Stream
      ' http.downloadStream takes only the URL and largeRequest, not the method and body arguments
      ' of callRESTfunction. Its result is passed on with no JSON parsing.
      Dim output = http.downloadStream(http.baseURL & "pprivate/downloadDocument/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", largeRequest)
      ' Unlike the calls that return response objects, a failed download here gives Nothing to
      ' both the event and the caller, so both must check for Nothing.
      If output Is Nothing Then
      RaiseEvent downloadDocumentDidFinish(Nothing)
      Return Nothing
      End If
      RaiseEvent downloadDocumentDidFinish(output)
      Return CType(output, IO.Stream)
      
End Function
''' <summary>
''' A separate event from downloadDocumentDidFinish, so a handler knows from which event it gets
''' whether a download was signed, but not which name it was for.
''' </summary>
Public Event downloadSignedDocumentDidFinish(ByVal value As IO.Stream)
Public Sub downloadSignedDocument_async(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() downloadSignedDocument(token, name, tabletName, largeRequest))
    thread.Start()
End Sub
Function downloadSignedDocument(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As IO.Stream
      ' The query is the same as in downloadDocument, and only the path gains /signed, as in
      ' ".../pprivate/downloadDocument/signed/?token=...&name=...&tabletName=...".
      Dim output = http.downloadStream(http.baseURL & "pprivate/downloadDocument/signed/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", largeRequest)
      If output Is Nothing Then
      RaiseEvent downloadSignedDocumentDidFinish(Nothing)
      Return Nothing
      End If
      RaiseEvent downloadSignedDocumentDidFinish(output)
      Return CType(output, IO.Stream)
      
End Function
Public Event cancelDocumentDidFinish(ByVal value As basicResponse)
Public Sub cancelDocument_async(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() cancelDocument(token, name, tabletName, largeRequest), Sub() RaiseEvent cancelDocumentDidFinish(Nothing)))
    thread.Start()
End Sub
Function cancelDocument(ByVal token As String, ByVal name As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As basicResponse
      ' A GET to pprivate/cancel carrying the document name and tablet, whose reply is mapped onto
      ' a basicResponse.
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/cancel/?token=" & Uri.EscapeDataString(If(token, "")) & "&name=" & Uri.EscapeDataString(If(name, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent cancelDocumentDidFinish(Nothing)
      Return New basicResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(basicResponse),Dictionary)
      RaiseEvent cancelDocumentDidFinish(output)
      Return CType(output, basicResponse)
      
End Function
Public Event downloadFormDidFinish(ByVal value As IO.Stream)
Public Sub downloadForm_async(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False)
    ' As with the other downloads, no fallback lambda is passed, so downloadFormDidFinish fires
    ' only from inside downloadForm.
    Dim thread As New Threading.Thread(Sub() downloadForm(token, tabletName, largeRequest))
    thread.Start()
End Sub
Function downloadForm(ByVal token As String, ByVal tabletName As String, Optional largeRequest As Boolean = False) As IO.Stream
      ' Mirrors downloadDocument without a name: only token and tabletName identify what to fetch.
      Dim output = http.downloadStream(http.baseURL & "pprivate/downloadForm/?token=" & Uri.EscapeDataString(If(token, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "", largeRequest)
      If output Is Nothing Then
      RaiseEvent downloadFormDidFinish(Nothing)
      Return Nothing
      End If
      RaiseEvent downloadFormDidFinish(output)
      Return CType(output, IO.Stream)
      
End Function
Public Event addTabletDidFinish(ByVal value As basicResponse)
Public Sub addTablet_async(ByVal token As String, ByVal userMail As String, ByVal tabletName As String, ByVal oldTabletName As String, ByVal appVersion As String, ByVal deviceToken As String, ByVal lastActiveDate As String, Optional largeRequest As Boolean = False)
    ' All seven text values are captured for the worker thread, and none is checked for emptiness
    ' before the request.
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() addTablet(token, userMail, tabletName, oldTabletName, appVersion, deviceToken, lastActiveDate, largeRequest), Sub() RaiseEvent addTabletDidFinish(Nothing)))
    thread.Start()
End Sub
Function addTablet(ByVal token As String, ByVal userMail As String, ByVal tabletName As String, ByVal oldTabletName As String, ByVal appVersion As String, ByVal deviceToken As String, ByVal lastActiveDate As String, Optional largeRequest As Boolean = False) As basicResponse
      ' Every value, including lastActiveDate, goes in the query string of a POST with an empty
      ' body. lastActiveDate is sent in whatever format the caller supplies, and a Nothing
      ' oldTabletName becomes oldTabletName= with no value.
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/Tablets/add/new/?token=" & Uri.EscapeDataString(If(token, "")) & "&userMail=" & Uri.EscapeDataString(If(userMail, "")) & "&tabletName=" & Uri.EscapeDataString(If(tabletName, "")) & "&oldTabletName=" & Uri.EscapeDataString(If(oldTabletName, "")) & "&appVersion=" & Uri.EscapeDataString(If(appVersion, "")) & "&deviceToken=" & Uri.EscapeDataString(If(deviceToken, "")) & "&lastActiveDate=" & Uri.EscapeDataString(If(lastActiveDate, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent addTabletDidFinish(Nothing)
      Return New basicResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(basicResponse),Dictionary)
      RaiseEvent addTabletDidFinish(output)
      Return CType(output, basicResponse)
      
End Function
Public Event getTabletsDidFinish(ByVal value As TabletsResponse)
Public Sub getTablets_async(ByVal token As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() getTablets(token, largeRequest), Sub() RaiseEvent getTabletsDidFinish(Nothing)))
    thread.Start()
End Sub
Function getTablets(ByVal token As String, Optional largeRequest As Boolean = False) As TabletsResponse
      ' Only the token is sent, giving ".../pprivate/Tablets/?token=...", and the reply is mapped
      ' onto TabletsResponse.
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/Tablets/?token=" & Uri.EscapeDataString(If(token, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent getTabletsDidFinish(Nothing)
      Return New TabletsResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(TabletsResponse),Dictionary)
      RaiseEvent getTabletsDidFinish(output)
      Return CType(output, TabletsResponse)
      
End Function
Public Event removeTabletsDidFinish(ByVal value As basicResponse)
''' <summary>
''' The id list comes before the token here, unlike every other method in this class, so positional
''' callers must watch the order.
''' </summary>
Public Sub removeTablets_async(ByVal idTabletSeparatedByComma As String, ByVal token As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() removeTablets(idTabletSeparatedByComma, token, largeRequest), Sub() RaiseEvent removeTabletsDidFinish(Nothing)))
    thread.Start()
End Sub
Function removeTablets(ByVal idTabletSeparatedByComma As String, ByVal token As String, Optional largeRequest As Boolean = False) As basicResponse
      ' The id list becomes a path segment rather than a query value. "4,7" with token "t" gives
      ' ".../pprivate/Tablets/remove/4,7/?token=t", and a Nothing list concatenates as empty,
      ' giving ".../remove//?token=t".
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/Tablets/remove/" & idTabletSeparatedByComma & "/?token=" & Uri.EscapeDataString(If(token, "")) & "", "POST", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent removeTabletsDidFinish(Nothing)
      Return New basicResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(basicResponse),Dictionary)
      RaiseEvent removeTabletsDidFinish(output)
      Return CType(output, basicResponse)
      
End Function
Public Event checkSignedDocumentHashesDidFinish(ByVal value As basicResponse)
Public Sub checkSignedDocumentHashes_async(ByVal token As String, ByVal hashesSeparatedByComma As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() checkSignedDocumentHashes(token, hashesSeparatedByComma, largeRequest), Sub() RaiseEvent checkSignedDocumentHashesDidFinish(Nothing)))
    thread.Start()
End Sub
Function checkSignedDocumentHashes(ByVal token As String, ByVal hashesSeparatedByComma As String, Optional largeRequest As Boolean = False) As basicResponse
      ' The whole list is one escaped value, so "h1,h2" goes as hashesSeparatedByComma=h1%2Ch2.
      ' The answer comes back as a single basicResponse, not one per hash.
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/checkSignedDocumentHashes/?token=" & Uri.EscapeDataString(If(token, "")) & "&hashesSeparatedByComma=" & Uri.EscapeDataString(If(hashesSeparatedByComma, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent checkSignedDocumentHashesDidFinish(Nothing)
      Return New basicResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(basicResponse),Dictionary)
      RaiseEvent checkSignedDocumentHashesDidFinish(output)
      Return CType(output, basicResponse)
      
End Function
Public Event checkSignedDocumentHashDidFinish(ByVal value As hashResponse)
''' <summary>
''' The single-hash variant of checkSignedDocumentHashes_async, which reports through its own event
''' typed as hashResponse.
''' </summary>
Public Sub checkSignedDocumentHash_async(ByVal token As String, ByVal hash As String, Optional largeRequest As Boolean = False)
    Dim thread As New Threading.Thread(Sub() http.runAsyncCall(Sub() checkSignedDocumentHash(token, hash, largeRequest), Sub() RaiseEvent checkSignedDocumentHashDidFinish(Nothing)))
    thread.Start()
End Sub
''' <summary>
''' Sends one hash as hash=..., and maps the reply onto a hashResponse rather than the basicResponse
''' the list check uses.
''' </summary>
Function checkSignedDocumentHash(ByVal token As String, ByVal hash As String, Optional largeRequest As Boolean = False) As hashResponse
      Dim response = http.callRESTfunction(http.baseURL & "pprivate/checkSignedDocumentHash/?token=" & Uri.EscapeDataString(If(token, "")) & "&hash=" & Uri.EscapeDataString(If(hash, "")) & "", "GET", "", Nothing, True, 0, largeRequest)
      If response = "" Then
      RaiseEvent checkSignedDocumentHashDidFinish(Nothing)
      Return New hashResponse
      End If
      Dim json_serializer As New System.Web.Script.Serialization.JavaScriptSerializer()
      json_serializer.MaxJsonLength = 2147483644
      Dim Dictionary = json_serializer.DeserializeObject(response)
      Dim output = http.deserializeDictionary(GetType(hashResponse),Dictionary)
      RaiseEvent checkSignedDocumentHashDidFinish(output)
      Return CType(output, hashResponse)
      
End Function
End Class   
End Namespace
