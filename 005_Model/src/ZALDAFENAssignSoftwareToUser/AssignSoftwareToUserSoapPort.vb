' Declares the WCF service contract for assigning software to a user. Its single Execute operation
' has no XmlSerializerFormat attribute, so it uses WCF's default DataContractSerializer.
Option Strict On
Option Explicit On


Namespace ZALDAFENAssignSoftwareToUser
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="ControlID", ConfigurationName:="ZALDAFENAssignSoftwareToUser.AssignSoftwareToUserSoapPort")>  _
    Public Interface AssignSoftwareToUserSoapPort
        
        <System.ServiceModel.OperationContractAttribute(Action:="ControlIDaction/AASSIGNSOFTWARETOUSER.Execute", ReplyAction:="*")>  _
        Function Execute(ByVal request As ExecuteRequest) As ExecuteResponse
    End Interface
    
End Namespace
