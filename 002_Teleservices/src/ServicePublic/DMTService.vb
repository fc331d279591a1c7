Option Strict Off
Option Explicit On

Namespace ServicePublic.DMTService
    
    ''' <summary>
    ''' Service contract for the remote operation. ConfigurationName is the contract name that
    ''' client endpoint entries in the application configuration must reference. Renaming either
    ''' side breaks endpoint lookup in the DMTServiceClient constructors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.InterRegimes.fr/DeclarationMedecinTraitant", ConfigurationName:="ServicePublic.DMTService.DMTService")>  _
    Public Interface DMTService
        
        ''' <summary>
        ''' Synchronous call. XmlSerializerFormat makes WCF serialize the request and response
        ''' message contracts with XmlSerializer, so the Xml* attributes on the classes below decide
        ''' the wire format. SupportFaults lets SOAP faults be read the same way, and ReplyAction
        ''' "*" accepts a reply whatever its action header says.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:3.0.0:LireMT", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function LireMT(ByVal request As InfoMTRequest) As InfoMTResponse
        
        ''' <summary>
        ''' Task-based twin of LireMT with the same Action. WCF matches an Async-suffixed method to
        ''' its synchronous counterpart and treats the pair as one operation, so both must keep the
        ''' same Action and the same message types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:3.0.0:LireMT", ReplyAction:="*")>  _
        Function LireMTAsync(ByVal request As InfoMTRequest) As System.Threading.Tasks.Task(Of InfoMTResponse)
        
    End Interface
    
    ''' <summary>
    ''' Client proxy that forwards every call to the channel ClientBase builds from the binding and
    ''' endpoint address picked by the constructor used.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class DMTServiceClient
        Inherits System.ServiceModel.ClientBase(Of DMTService)
        Implements DMTService
        
        ''' <summary>
        ''' Uses the endpoint in configuration whose contract matches the contract's
        ''' ConfigurationName. ClientBase throws if configuration holds none or several such
        ''' endpoints.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element from configuration and takes both the binding and the
        ''' address from it.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Same named endpoint, but this string replaces the configured address. It is turned into
        ''' an EndpointAddress, so it must be a valid absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code with no configuration lookup, so the binding and
        ''' address given here must match what the service expects.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Blocks until the reply arrives. Transport errors and SOAP faults surface as exceptions
        ''' from the channel, and ClientBase opens the channel on first use if it is not already
        ''' open.
        ''' </summary>
        Public Function LireMT(ByVal request As InfoMTRequest) As InfoMTResponse Implements DMTService.LireMT
            Return MyBase.Channel.LireMT(request)
        End Function
        
        ''' <summary>
        ''' Returns the channel's task without awaiting it, so the caller decides when to observe
        ''' the result or its failure.
        ''' </summary>
        Public Function LireMTAsync(ByVal request As InfoMTRequest) As System.Threading.Tasks.Task(Of InfoMTResponse) Implements DMTService.LireMTAsync
            Return MyBase.Channel.LireMTAsync(request)
        End Function
        
    End Class
    
    ''' <summary>
    ''' Unwrapped message contract: SI_REQMT goes straight into the SOAP body with no operation
    ''' wrapper element. Each of the four header fields becomes its own SOAP header in the namespace
    ''' its attribute names.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class InfoMTRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        ''' <summary>
        ''' Written in the WS-Security namespace. Its content is whatever the caller puts into this
        ''' object before the call.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
        Public ContexteBAM As ContexteBAM
        
        ''' <summary>
        ''' WS-Addressing MessageID header set by the caller. The response exposes its own MessageID
        ''' header of the same type.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' The only body member, so the body holds exactly one element, in the urn:ir:si_reqmt
        ''' namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:ir:si_reqmt", Order:=0)>  _
        Public SI_REQMT As SI_REQMT_SI_REQMT
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns every header and the body in one step. The parameterless constructor leaves all
        ''' five fields Nothing for the caller to fill.
        ''' </summary>
        Public Sub New(ByVal ContexteLPS As ContexteLPS, ByVal Security As SecurityHeaderType, ByVal ContexteBAM As ContexteBAM, ByVal MessageID As AttributedURIType, ByVal SI_REQMT As SI_REQMT_SI_REQMT)
            MyBase.New
            Me.ContexteLPS = ContexteLPS
            Me.Security = Security
            Me.ContexteBAM = ContexteBAM
            Me.MessageID = MessageID
            Me.SI_REQMT = SI_REQMT
        End Sub
    End Class
    
    ''' <summary>
    ''' Response contract, also unwrapped: the body element is read into SI_INFOMT and the
    ''' addressing header into MessageID.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class InfoMTResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:ir:si_infomt", Order:=0)>  _
        Public SI_INFOMT As SI_INFOMT_SI_INFOMT
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal SI_INFOMT As SI_INFOMT_SI_INFOMT)
            MyBase.New
            Me.MessageID = MessageID
            Me.SI_INFOMT = SI_INFOMT
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:si_reqmt")>  _
    Public Class SI_REQMT_SI_REQMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Date is a value type and always holds a value, which is why the separate Specified flag
        ''' decides whether Temps is sent.
        ''' </summary>
        Private tempsField As Date
        
        Private tempsSpecifiedField As Boolean
        
        Private bENEFICIAIREField As Beneficiaire_SI_REQMT
        
        ''' <summary>
        ''' Serialized only while TempsSpecified is True. Setting Temps does not set the flag, so
        ''' the element stays out of the request until the caller sets TempsSpecified too. On
        ''' reading, XmlSerializer sets the flag when the element is present.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Temps() As Date
            Get
                Return Me.tempsField
            End Get
            Set
                Me.tempsField = value
                Me.RaisePropertyChanged("Temps")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer recognises the Temps plus
        ''' Specified naming pair and uses it to emit or skip Temps.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TempsSpecified() As Boolean
            Get
                Return Me.tempsSpecifiedField
            End Get
            Set
                Me.tempsSpecifiedField = value
                Me.RaisePropertyChanged("TempsSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' The Order values fix the element sequence as Temps, then BENEFICIAIRE. A Nothing value
        ''' is left out of the XML rather than sent as an empty element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property BENEFICIAIRE() As Beneficiaire_SI_REQMT
            Get
                Return Me.bENEFICIAIREField
            End Get
            Set
                Me.bENEFICIAIREField = value
                Me.RaisePropertyChanged("BENEFICIAIRE")
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by every setter after the field is stored, even when the new value equals the old
        ''' one. The name passed matches the property name so bindings can find it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a subclass can raise notifications for extra properties through the same
        ''' event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Beneficiary block, serialized as Nir, NirOD, DateNai, RangNai and COUVERTURE in that order
    ''' because of the Order values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:si_reqmt")>  _
    Public Class Beneficiaire_SI_REQMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nirField As Matricule_SI_REQMT
        
        ''' <summary>
        ''' Uses the same number-and-key type as Nir. Like every reference member here, leaving it
        ''' Nothing just omits the element.
        ''' </summary>
        Private nirODField As Matricule_SI_REQMT
        
        ''' <summary>
        ''' Birth date and rank are plain strings with no parsing or checks here. They are sent
        ''' unchanged, so the caller must supply them in the format the service accepts.
        ''' </summary>
        Private dateNaiField As String
        
        Private rangNaiField As String
        
        Private cOUVERTUREField As Couverture_SI_REQMT
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nir() As Matricule_SI_REQMT
            Get
                Return Me.nirField
            End Get
            Set
                Me.nirField = value
                Me.RaisePropertyChanged("Nir")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property NirOD() As Matricule_SI_REQMT
            Get
                Return Me.nirODField
            End Get
            Set
                Me.nirODField = value
                Me.RaisePropertyChanged("NirOD")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property DateNai() As String
            Get
                Return Me.dateNaiField
            End Get
            Set
                Me.dateNaiField = value
                Me.RaisePropertyChanged("DateNai")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property RangNai() As String
            Get
                Return Me.rangNaiField
            End Get
            Set
                Me.rangNaiField = value
                Me.RaisePropertyChanged("RangNai")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property COUVERTURE() As Couverture_SI_REQMT
            Get
                Return Me.cOUVERTUREField
            End Get
            Set
                Me.cOUVERTUREField = value
                Me.RaisePropertyChanged("COUVERTURE")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Number-and-key pair serialized as Num, then Cle. The class does not check that the key
    ''' matches the number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:si_reqmt")>  _
    Public Class Matricule_SI_REQMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private numField As String
        
        Private cleField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Num() As String
            Get
                Return Me.numField
            End Get
            Set
                Me.numField = value
                Me.RaisePropertyChanged("Num")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                Me.cleField = value
                Me.RaisePropertyChanged("Cle")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Three coverage codes sent as strings in the order GrandRegime, Organisme, EntiteGestion. No
    ''' length or format rule is enforced here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:si_reqmt")>  _
    Public Class Couverture_SI_REQMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private grandRegimeField As String
        
        Private organismeField As String
        
        Private entiteGestionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property GrandRegime() As String
            Get
                Return Me.grandRegimeField
            End Get
            Set
                Me.grandRegimeField = value
                Me.RaisePropertyChanged("GrandRegime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Organisme() As String
            Get
                Return Me.organismeField
            End Get
            Set
                Me.organismeField = value
                Me.RaisePropertyChanged("Organisme")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property EntiteGestion() As String
            Get
                Return Me.entiteGestionField
            End Get
            Set
                Me.entiteGestionField = value
                Me.RaisePropertyChanged("EntiteGestion")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body with no fixed structure: the serializer puts child elements into Any and
    ''' attributes into AnyAttr, so reading a value means walking these raw XML nodes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:si_infomt")>  _
    Public Class SI_INFOMT_SI_INFOMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' XmlAnyElement with no name collects every child element of the body in document order.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        ''' <summary>
        ''' Receives every attribute on the body element, since no other member maps attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
