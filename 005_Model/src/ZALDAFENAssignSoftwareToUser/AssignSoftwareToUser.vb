Namespace ZALDAFENAssignSoftwareToUser
''' <summary>
''' This is the outgoing message, wrapped in AssignSoftwareToUser.Execute in the ControlID
''' namespace. Order places Usercod, Softcod and Asigna in that sequence in the body.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="AssignSoftwareToUser.Execute", WrapperNamespace:="ControlID", IsWrapped:=true)>  _
Public Class ExecuteRequest
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=0)>  _
    Public Usercod As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=1)>  _
    Public Softcod As Long
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=2)>  _
    Public Asigna As Boolean
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Usercod As String, ByVal Softcod As Long, ByVal Asigna As Boolean)
        MyBase.New
        Me.Usercod = Usercod
        Me.Softcod = Softcod
        Me.Asigna = Asigna
    End Sub
End Class

''' <summary>
''' The reply carries the same three parts in the same order, holding the values as the service
''' reports them after the call.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="AssignSoftwareToUser.ExecuteResponse", WrapperNamespace:="ControlID", IsWrapped:=true)>  _
Public Class ExecuteResponse
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=0)>  _
    Public Usercod As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=1)>  _
    Public Softcod As Long
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=2)>  _
    Public Asigna As Boolean
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Usercod As String, ByVal Softcod As Long, ByVal Asigna As Boolean)
        MyBase.New
        Me.Usercod = Usercod
        Me.Softcod = Softcod
        Me.Asigna = Asigna
    End Sub
End Class

''' <summary>
''' WCF client for the AssignSoftwareToUserSoapPort contract. Its constructors choose the endpoint
''' as ClientBase does: from configuration, by default or by name, optionally with an address
''' override, or from a binding and address given in code.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class AssignSoftwareToUserSoapPortClient
    Inherits System.ServiceModel.ClientBase(Of AssignSoftwareToUserSoapPort)
    Implements AssignSoftwareToUserSoapPort
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Implements the contract method directly and hands the request to the channel unchanged;
    ''' errors reach the caller as exceptions.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse Implements AssignSoftwareToUserSoapPort.Execute
        Return MyBase.Channel.Execute(request)
    End Function
    
    ''' <summary>
    ''' All three parameters are ByRef: their values form the request and are then overwritten with
    ''' the reply's values. For example, a caller that passes Asigna = True finds False in that
    ''' variable if the reply carries False.
    ''' </summary>
    Public Sub Execute(ByRef Usercod As String, ByRef Softcod As Long, ByRef Asigna As Boolean)
        Dim inValue As ExecuteRequest = New ExecuteRequest
        inValue.Usercod = Usercod
        inValue.Softcod = Softcod
        inValue.Asigna = Asigna
        ' Calls through the interface, which lands on the overload above that takes the whole
        ' request.
        Dim retVal As ExecuteResponse = CType(Me,AssignSoftwareToUserSoapPort).Execute(inValue)
        ' Values are copied back only after the call returns. If it throws, the caller's variables
        ' keep what was passed in.
        Usercod = retVal.Usercod
        Softcod = retVal.Softcod
        Asigna = retVal.Asigna
    End Sub
End Class
End Namespace
