' Declares the WCF contract for the extended token user lookup and a ClientBase client for it.
' Callers supply a binding and an endpoint. They then call Execute with either a full request or
' just a token string; the token-string form unwraps the response to its Userinfo.
Option Strict On
Option Explicit On


Namespace ETIDgetUserExtendedByToken
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="ControlID", ConfigurationName:="ETIDgetUserExtendedByToken.GetUserExtendByTokenSoapPort")>  _
    Public Interface GetUserExtendByTokenSoapPort
        
        <System.ServiceModel.OperationContractAttribute(Action:="ControlIDaction/AGETUSEREXTENDBYTOKEN.Execute", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse
    End Interface

    ''' <summary>Client for the extended user lookup, built like the other services' clients.</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class GetUserExtendByTokenSoapPortClient
        Inherits System.ServiceModel.ClientBase(Of GetUserExtendByTokenSoapPort)
        Implements GetUserExtendByTokenSoapPort

        ''' <summary>
        ''' This is the class's only constructor, so the caller must always supply the binding and
        ''' the endpoint address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse Implements GetUserExtendByTokenSoapPort.Execute
            ' Sends the request over the ClientBase channel and returns the reply unchanged.
            Return MyBase.Channel.Execute(request)
        End Function

        Public Function Execute(ByVal Token As String) As sdtUserExtend
            ' Casting Me to the interface sends the call to the request-based Execute above. This
            ' overload therefore only wraps the token in an ExecuteRequest and returns the
            ' Userinfo of the reply.
            Return CType(Me, GetUserExtendByTokenSoapPort).Execute(New ExecuteRequest(Token)).Userinfo
        End Function
    End Class
    
End Namespace
