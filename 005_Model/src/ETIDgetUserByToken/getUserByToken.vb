Namespace ETIDgetUserByToken
''' <summary>
''' Holds one user record as the service returns it. The XmlType attribute reads and writes its
''' elements under the ControlID namespace. Each property is a plain backing field whose setter
''' notifies listeners through RaisePropertyChanged.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="ControlID")>  _
Public Class sdtUser
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' The serializer sets only the elements it finds, so any the reply omits leave these string
    ''' fields as Nothing and categoriaField as 0.
    ''' </summary>
    Private codigoField As String
    
    Private usuarioField As String
    
    Private dNIField As String
    
    Private direccionField As String
    
    Private cPostalField As String
    
    Private poblacionField As String
    
    Private provinciaField As String
    
    Private paisField As String
    
    Private correoField As String
    
    Private webField As String
    
    Private categoriaField As Long
    
    Public Property Codigo() As String
        Get
            Return Me.codigoField
        End Get
        Set
            ' The setter stores the value and then raises PropertyChanged on every assignment,
            ' even when the value is unchanged, so deserializing fires one notification per
            ' element read.
            Me.codigoField = value
            Me.RaisePropertyChanged("Codigo")
        End Set
    End Property
    
    Public Property Usuario() As String
        Get
            Return Me.usuarioField
        End Get
        Set
            Me.usuarioField = value
            Me.RaisePropertyChanged("Usuario")
        End Set
    End Property
    
    Public Property DNI() As String
        Get
            Return Me.dNIField
        End Get
        Set
            Me.dNIField = value
            Me.RaisePropertyChanged("DNI")
        End Set
    End Property
    
    Public Property Direccion() As String
        Get
            Return Me.direccionField
        End Get
        Set
            Me.direccionField = value
            Me.RaisePropertyChanged("Direccion")
        End Set
    End Property
    
    Public Property CPostal() As String
        Get
            Return Me.cPostalField
        End Get
        Set
            Me.cPostalField = value
            Me.RaisePropertyChanged("CPostal")
        End Set
    End Property
    
    Public Property Poblacion() As String
        Get
            Return Me.poblacionField
        End Get
        Set
            Me.poblacionField = value
            Me.RaisePropertyChanged("Poblacion")
        End Set
    End Property
    
    Public Property Provincia() As String
        Get
            Return Me.provinciaField
        End Get
        Set
            Me.provinciaField = value
            Me.RaisePropertyChanged("Provincia")
        End Set
    End Property
    
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set
            Me.paisField = value
            Me.RaisePropertyChanged("Pais")
        End Set
    End Property
    
    Public Property Correo() As String
        Get
            Return Me.correoField
        End Get
        Set
            Me.correoField = value
            Me.RaisePropertyChanged("Correo")
        End Set
    End Property
    
    Public Property Web() As String
        Get
            Return Me.webField
        End Get
        Set
            Me.webField = value
            Me.RaisePropertyChanged("Web")
        End Set
    End Property
    
    ''' <summary>
    ''' Categoria is the only numeric member. It is a Long, so a non-numeric element in the reply
    ''' makes deserialization fail instead of yielding 0.
    ''' </summary>
    Public Property Categoria() As Long
        Get
            Return Me.categoriaField
        End Get
        Set
            Me.categoriaField = value
            Me.RaisePropertyChanged("Categoria")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Every setter calls this. The name passed must match the property name exactly, or bound
    ''' listeners miss the change. With no handlers attached, RaiseEvent does nothing.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' This is the outgoing message: wrapped in a GetUserByToken.Execute element in the ControlID
''' namespace, with Token as its only body part.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="GetUserByToken.Execute", WrapperNamespace:="ControlID", IsWrapped:=true)>  _
Public Class ExecuteRequest
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=0)>  _
    Public Token As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Stores the token as given, with no check for Nothing or an empty string.
    ''' </summary>
    Public Sub New(ByVal Token As String)
        MyBase.New
        Me.Token = Token
    End Sub
End Class

''' <summary>
''' This is the reply message, wrapped in GetUserByToken.ExecuteResponse in the ControlID namespace,
''' with Userinfo as its only body part.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="GetUserByToken.ExecuteResponse", WrapperNamespace:="ControlID", IsWrapped:=true)>  _
Public Class ExecuteResponse
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="ControlID", Order:=0)>  _
    Public Userinfo As sdtUser
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Userinfo As sdtUser)
        MyBase.New
        Me.Userinfo = Userinfo
    End Sub
End Class

''' <summary>
''' WCF client for the GetUserByTokenSoapPort contract. The ClientBase parent owns the channel, so
''' opening, closing and faulted states follow ClientBase rules.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class GetUserByTokenSoapPortClient
    Inherits System.ServiceModel.ClientBase(Of GetUserByTokenSoapPort)
    Implements GetUserByTokenSoapPort
    
    ''' <summary>
    ''' Uses the endpoint that the application configuration defines for this contract.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Takes the named configuration endpoint but replaces its address with remoteAddress; the next
    ''' overload does the same with an EndpointAddress.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Builds the endpoint entirely from code, with no configuration lookup.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Implements the contract's Execute under a different name and is hidden from IntelliSense by
    ''' its EditorBrowsable attribute. It hands the request straight to the channel that ClientBase
    ''' owns, so faults and communication errors reach the caller as exceptions.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Function ETIDgetUserByToken_GetUserByTokenSoapPort_Execute(ByVal request As ExecuteRequest) As ExecuteResponse Implements GetUserByTokenSoapPort.Execute
        Return MyBase.Channel.Execute(request)
    End Function
    
    ''' <summary>
    ''' Wraps the token in an ExecuteRequest, sends it through the contract method and returns only
    ''' Userinfo. Nothing is caught here, so a failed call throws rather than returning Nothing.
    ''' </summary>
    Public Function Execute(ByVal Token As String) As sdtUser
        Dim inValue As ExecuteRequest = New ExecuteRequest
        inValue.Token = Token
        ' The implementing method is not named Execute on this class, so the call goes through the
        ' interface to reach it.
        Dim retVal As ExecuteResponse = CType(Me,GetUserByTokenSoapPort).Execute(inValue)
        Return retVal.Userinfo
    End Function
End Class
End Namespace
