Namespace ETIDgetUserExtendedByToken

<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="GetUserExtendByToken.Execute", WrapperNamespace:="BrileDex", IsWrapped:=true)>  _
Public Class ExecuteRequest

    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="BrileDex", Order:=0)>  _
    Public Token As String

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Token As String)
        MyBase.New
        Me.Token = Token
    End Sub
End Class

<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="GetUserExtendByToken.ExecuteResponse", WrapperNamespace:="BrileDex", IsWrapped:=true)>  _
Public Class ExecuteResponse

    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="BrileDex", Order:=0)>  _
    Public Userinfo As sdtUserExtend

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Userinfo As sdtUserExtend)
        MyBase.New
        Me.Userinfo = Userinfo
    End Sub
End Class
End Namespace

Namespace ETIDrequestToken

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="BrileDex", ConfigurationName:="ETIDrequestToken.RequestTokenSoapPort")>  _
Public Interface RequestTokenSoapPort

    <System.ServiceModel.OperationContractAttribute(Action:="BrileDexaction/AREQUESTTOKEN.Execute", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse
End Interface

<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="RequestToken.ExecuteResponse", WrapperNamespace:="BrileDex", IsWrapped:=true)>  _
Public Class ExecuteResponse

    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="BrileDex", Order:=0)>  _
    Public Token As String

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Token As String)
        MyBase.New
        Me.Token = Token
    End Sub
End Class
End Namespace

Namespace ETIDtokenIsValid

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="BrileDex", ConfigurationName:="ETIDtokenIsValid.TokenIsValidSoapPort")>  _
Public Interface TokenIsValidSoapPort

    <System.ServiceModel.OperationContractAttribute(Action:="BrileDexaction/ATOKENISVALID.Execute", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse
End Interface

<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="TokenIsValid.ExecuteResponse", WrapperNamespace:="BrileDex", IsWrapped:=true)>  _
Public Class ExecuteResponse

    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="BrileDex", Order:=0)>  _
    Public Access As Boolean

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal Access As Boolean)
        MyBase.New
        Me.Access = Access
    End Sub
End Class
End Namespace
