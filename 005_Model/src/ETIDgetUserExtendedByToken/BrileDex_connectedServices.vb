' Defines the data and SOAP client types for three calls to a service whose XML and message
' elements live in the "BrileDex" namespace. sdtUserExtend is a user profile that XmlSerializer
' reads and writes, and each of its setters raises PropertyChanged. The two client classes follow
' the same path. A flat Execute overload copies its arguments into an ExecuteRequest message
' contract and calls the contract-typed Execute through the service interface. That call goes to
' the WCF channel held by ClientBase, and the overload returns one member of the response.
Namespace ETIDgetUserExtendedByToken
    
    ''' <summary>
    ''' Maps a user's extended profile for XmlSerializer in the "BrileDex" XML namespace. Element
    ''' names come from the property names, so renaming a property or the namespace stops the
    ''' matching elements from being read. Elements absent from the XML leave strings as Nothing and
    ''' Categoria as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="BrileDex")>  _
    Public Class sdtUserExtend
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' These backing fields hold the values behind the public properties. XmlSerializer only
        ''' reads and writes public members, so the element names come from the properties, not from
        ''' these private field names.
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
        
        ''' <summary>
        ''' Categoria is a Long, so its element maps to xs:long. A missing element leaves it at 0,
        ''' not Nothing, and text that is not a valid Long makes deserialization fail.
        ''' </summary>
        Private categoriaField As Long
        
        ''' <summary>
        ''' Definible01 to Definible20 are twenty string slots handled identically. Their element
        ''' names keep the two-digit suffix, so an element named Definible1 would not bind to any of
        ''' them.
        ''' </summary>
        Private definible01Field As String
        
        Private definible02Field As String
        
        Private definible03Field As String
        
        Private definible04Field As String
        
        Private definible05Field As String
        
        Private definible06Field As String
        
        Private definible07Field As String
        
        Private definible08Field As String
        
        Private definible09Field As String
        
        Private definible10Field As String
        
        Private definible11Field As String
        
        Private definible12Field As String
        
        Private definible13Field As String
        
        Private definible14Field As String
        
        Private definible15Field As String
        
        Private definible16Field As String
        
        Private definible17Field As String
        
        Private definible18Field As String
        
        Private definible19Field As String
        
        Private definible20Field As String
        
        ''' <summary>
        ''' Each setter stores the value and then raises PropertyChanged with its own property name.
        ''' It does this even when the new value equals the old one, so every assignment, including
        ''' those XmlSerializer makes while reading, produces a notification.
        ''' </summary>
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
                ' The name passed must match the property name exactly. Listeners use it to decide
                ' which property to refresh, so a misspelling stops updates for that property
                ' without any error.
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
        ''' Assigning the same number again still raises the event, because there is no equality
        ''' check.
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
        
        Public Property Definible01() As String
            Get
                Return Me.definible01Field
            End Get
            Set
                Me.definible01Field = value
                Me.RaisePropertyChanged("Definible01")
            End Set
        End Property
        
        Public Property Definible02() As String
            Get
                Return Me.definible02Field
            End Get
            Set
                Me.definible02Field = value
                Me.RaisePropertyChanged("Definible02")
            End Set
        End Property
        
        Public Property Definible03() As String
            Get
                Return Me.definible03Field
            End Get
            Set
                Me.definible03Field = value
                Me.RaisePropertyChanged("Definible03")
            End Set
        End Property
        
        Public Property Definible04() As String
            Get
                Return Me.definible04Field
            End Get
            Set
                Me.definible04Field = value
                Me.RaisePropertyChanged("Definible04")
            End Set
        End Property
        
        Public Property Definible05() As String
            Get
                Return Me.definible05Field
            End Get
            Set
                Me.definible05Field = value
                Me.RaisePropertyChanged("Definible05")
            End Set
        End Property
        
        Public Property Definible06() As String
            Get
                Return Me.definible06Field
            End Get
            Set
                Me.definible06Field = value
                Me.RaisePropertyChanged("Definible06")
            End Set
        End Property
        
        Public Property Definible07() As String
            Get
                Return Me.definible07Field
            End Get
            Set
                Me.definible07Field = value
                Me.RaisePropertyChanged("Definible07")
            End Set
        End Property
        
        Public Property Definible08() As String
            Get
                Return Me.definible08Field
            End Get
            Set
                Me.definible08Field = value
                Me.RaisePropertyChanged("Definible08")
            End Set
        End Property
        
        Public Property Definible09() As String
            Get
                Return Me.definible09Field
            End Get
            Set
                Me.definible09Field = value
                Me.RaisePropertyChanged("Definible09")
            End Set
        End Property
        
        Public Property Definible10() As String
            Get
                Return Me.definible10Field
            End Get
            Set
                Me.definible10Field = value
                Me.RaisePropertyChanged("Definible10")
            End Set
        End Property
        
        Public Property Definible11() As String
            Get
                Return Me.definible11Field
            End Get
            Set
                Me.definible11Field = value
                Me.RaisePropertyChanged("Definible11")
            End Set
        End Property
        
        Public Property Definible12() As String
            Get
                Return Me.definible12Field
            End Get
            Set
                Me.definible12Field = value
                Me.RaisePropertyChanged("Definible12")
            End Set
        End Property
        
        Public Property Definible13() As String
            Get
                Return Me.definible13Field
            End Get
            Set
                Me.definible13Field = value
                Me.RaisePropertyChanged("Definible13")
            End Set
        End Property
        
        Public Property Definible14() As String
            Get
                Return Me.definible14Field
            End Get
            Set
                Me.definible14Field = value
                Me.RaisePropertyChanged("Definible14")
            End Set
        End Property
        
        Public Property Definible15() As String
            Get
                Return Me.definible15Field
            End Get
            Set
                Me.definible15Field = value
                Me.RaisePropertyChanged("Definible15")
            End Set
        End Property
        
        Public Property Definible16() As String
            Get
                Return Me.definible16Field
            End Get
            Set
                Me.definible16Field = value
                Me.RaisePropertyChanged("Definible16")
            End Set
        End Property
        
        Public Property Definible17() As String
            Get
                Return Me.definible17Field
            End Get
            Set
                Me.definible17Field = value
                Me.RaisePropertyChanged("Definible17")
            End Set
        End Property
        
        Public Property Definible18() As String
            Get
                Return Me.definible18Field
            End Get
            Set
                Me.definible18Field = value
                Me.RaisePropertyChanged("Definible18")
            End Set
        End Property
        
        Public Property Definible19() As String
            Get
                Return Me.definible19Field
            End Get
            Set
                Me.definible19Field = value
                Me.RaisePropertyChanged("Definible19")
            End Set
        End Property
        
        Public Property Definible20() As String
            Get
                Return Me.definible20Field
            End Get
            Set
                Me.definible20Field = value
                Me.RaisePropertyChanged("Definible20")
            End Set
        End Property
        
        ''' <summary>
        ''' The event is Nothing until a handler attaches. Visual Basic's RaiseEvent does nothing in
        ''' that case, so setters can run before anyone subscribes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaisePropertyChanged is Protected, so a derived class can raise the event for properties
        ''' it adds. The sender is always this instance.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' A new PropertyChangedEventArgs is created on every call, so handlers must not
            ' compare argument objects by reference across events.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace

Namespace ETIDrequestToken
    
    ''' <summary>
    ''' This is a wrapped message contract. The SOAP body holds one "RequestToken.Execute" element
    ''' in the "BrileDex" namespace, with Id, User and Password inside it. WrapperName, the
    ''' namespace and member Order must match what the service expects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RequestToken.Execute", WrapperNamespace:="BrileDex", IsWrapped:=true)>  _
    Public Class ExecuteRequest
        
        ''' <summary>
        ''' Order sets each child's position inside the wrapper: Id first, then User, then Password.
        ''' Renumbering these changes the element sequence that the service receives.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="BrileDex", Order:=0)>  _
        Public Id As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="BrileDex", Order:=1)>  _
        Public User As String
        
        ''' <summary>
        ''' The password is sent as an ordinary body element. Any protection for it comes from the
        ''' binding the client is built with.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="BrileDex", Order:=2)>  _
        Public Password As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This constructor only copies the three values. It performs no checks, so Nothing values
        ''' are sent as they are.
        ''' </summary>
        Public Sub New(ByVal Id As String, ByVal User As String, ByVal Password As String)
            MyBase.New
            Me.Id = Id
            Me.User = User
            Me.Password = Password
        End Sub
    End Class
    
    ''' <summary>
    ''' RequestTokenSoapPortClient is the WCF client for the token request. ClientBase creates the
    ''' channel for the RequestTokenSoapPort contract from the endpoint the constructor selects and
    ''' opens it on first use. As with any ClientBase, the caller closes or aborts the client when
    ''' done.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class RequestTokenSoapPortClient
        Inherits System.ServiceModel.ClientBase(Of Model.ETIDrequestToken.RequestTokenSoapPort)
        Implements Model.ETIDrequestToken.RequestTokenSoapPort
        
        ''' <summary>
        ''' Uses the single endpoint configured for this contract in the application configuration.
        ''' ClientBase throws if there is no such endpoint or if there is more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a configured endpoint by its name, for configurations that define several.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and behaviours from the named endpoint but sends requests to
        ''' remoteAddress instead of the configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration entry, because both the binding and the address come from the
        ''' caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Execute(ByVal request As Model.ETIDrequestToken.ExecuteRequest) As Model.ETIDrequestToken.ExecuteResponse Implements Model.ETIDrequestToken.RequestTokenSoapPort.Execute
            ' Sends the request through the ClientBase channel and waits for the reply.
            ' Communication failures and SOAP faults surface here as exceptions, so no response
            ' object is returned in those cases.
            Return MyBase.Channel.Execute(request)
        End Function
        
        ''' <summary>
        ''' This convenience overload takes plain strings and returns only the Token member of the
        ''' reply, dropping the rest of the response object.
        ''' </summary>
        Public Function Execute(ByVal Id As String, ByVal User As String, ByVal Password As String) As String
            Dim inValue As Model.ETIDrequestToken.ExecuteRequest = New Model.ETIDrequestToken.ExecuteRequest()
            inValue.Id = Id
            inValue.User = User
            inValue.Password = Password
            ' The call goes through the contract interface, so it reaches the Execute(request)
            ' implementation above and from there the channel.
            Dim retVal As Model.ETIDrequestToken.ExecuteResponse = CType(Me,Model.ETIDrequestToken.RequestTokenSoapPort).Execute(inValue)
            Return retVal.Token
        End Function
    End Class
End Namespace

Namespace ETIDtokenIsValid
    
    ''' <summary>
    ''' This is the wrapped message contract for the validity check. The body holds one
    ''' "TokenIsValid.Execute" element in "BrileDex", with Id, Token and Software as children in
    ''' that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="TokenIsValid.Execute", WrapperNamespace:="BrileDex", IsWrapped:=true)>  _
    Public Class ExecuteRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="BrileDex", Order:=0)>  _
        Public Id As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="BrileDex", Order:=1)>  _
        Public Token As String
        
        ''' <summary>
        ''' Software is a Long, so it is always written. If it is never set, it is sent as 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="BrileDex", Order:=2)>  _
        Public Software As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This constructor copies the values without validating them.
        ''' </summary>
        Public Sub New(ByVal Id As String, ByVal Token As String, ByVal Software As Long)
            MyBase.New
            Me.Id = Id
            Me.Token = Token
            Me.Software = Software
        End Sub
    End Class
    
    ''' <summary>
    ''' TokenIsValidSoapPortClient is the WCF client for the token check. It works like
    ''' RequestTokenSoapPortClient, with the same constructor choices for endpoint configuration,
    ''' address and binding.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class TokenIsValidSoapPortClient
        Inherits System.ServiceModel.ClientBase(Of Model.ETIDtokenIsValid.TokenIsValidSoapPort)
        Implements Model.ETIDtokenIsValid.TokenIsValidSoapPort
        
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
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Execute(ByVal request As Model.ETIDtokenIsValid.ExecuteRequest) As Model.ETIDtokenIsValid.ExecuteResponse Implements Model.ETIDtokenIsValid.TokenIsValidSoapPort.Execute
            ' Forwards the request to the ClientBase channel. Transport errors and SOAP faults are
            ' thrown from here.
            Return MyBase.Channel.Execute(request)
        End Function
        
        ''' <summary>
        ''' This convenience overload packs the three arguments into a request and returns only the
        ''' response's Access flag.
        ''' </summary>
        Public Function Execute(ByVal Id As String, ByVal Token As String, ByVal Software As Long) As Boolean
            Dim inValue As Model.ETIDtokenIsValid.ExecuteRequest = New Model.ETIDtokenIsValid.ExecuteRequest()
            inValue.Id = Id
            inValue.Token = Token
            inValue.Software = Software
            ' The call goes through the TokenIsValidSoapPort interface, which lands in the
            ' Execute(request) method above.
            Dim retVal As Model.ETIDtokenIsValid.ExecuteResponse = CType(Me,Model.ETIDtokenIsValid.TokenIsValidSoapPort).Execute(inValue)
            Return retVal.Access
        End Function
    End Class
End Namespace
