' Declares the WCF service contract for the token user lookup: one SOAP operation that takes an
' ExecuteRequest and returns an ExecuteResponse.
Option Strict On
Option Explicit On


Namespace ETIDgetUserByToken
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="ControlID", ConfigurationName:="ETIDgetUserByToken.GetUserByTokenSoapPort")>  _
    Public Interface GetUserByTokenSoapPort
        
        ''' <summary>
        ''' ReplyAction "*" accepts a reply with any action, and XmlSerializer formats both the
        ''' messages and SOAP faults.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="ControlIDaction/AGETUSERBYTOKEN.Execute", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse
    End Interface
    
End Namespace
