Option Strict On
Option Explicit On


Namespace ETIDgetUserExtendedByToken
    
    ''' <summary>
    ''' Client contract for a SOAP service. ConfigurationName must equal the contract name of an
    ''' endpoint in the configuration file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="ControlID", ConfigurationName:="ETIDgetUserExtendedByToken.GetUserExtendByTokenSoapPort")>  _
    Public Interface GetUserExtendByTokenSoapPort
        
        ''' <summary>
        ''' Action must match the service's SOAPAction. SupportFaults lets SOAP faults be read
        ''' through XmlSerializer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="ControlIDaction/AGETUSEREXTENDBYTOKEN.Execute", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse
    End Interface
    
End Namespace
