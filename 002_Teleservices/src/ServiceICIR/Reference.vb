Option Strict Off
Option Explicit On

Namespace ServiceICIR
    
    ''' <summary>
    ''' Contract that the WCF runtime uses for the identity lookup service. ConfigurationName is the
    ''' string that the contract attribute of a client endpoint in the application configuration
    ''' must match. Renaming the interface alone leaves configuration working, but changing this
    ''' value does not.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.cnamts.fr/webservice", ConfigurationName:="ServiceICIR.ICIRService")>  _
    Public Interface ICIRService
        
        ''' <summary>
        ''' Synchronous lookup that takes a beneficiary request. XmlSerializerFormat makes WCF use
        ''' XmlSerializer for this message. That serializer is the one that honours the XmlElement
        ''' Order and XmlAnyElement attributes on the data classes below, and SupportFaults extends
        ''' it to SOAP faults. ReplyAction "*" accepts a reply whatever action header it carries.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecCarteVitale", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function rechercherInsAvecCarteVitale(ByVal request As rechercherInsAvecCarteVitale) As rechercherInsAvecCarteVitaleResponse
        
        ''' <summary>
        ''' Uses the same Action as the synchronous method. WCF pairs a Task-returning method whose
        ''' name adds Async with its synchronous twin as one operation, so both put the same message
        ''' on the wire.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecCarteVitale", ReplyAction:="*")>  _
        Function rechercherInsAvecCarteVitaleAsync(ByVal request As rechercherInsAvecCarteVitale) As System.Threading.Tasks.Task(Of rechercherInsAvecCarteVitaleResponse)
        
        ''' <summary>
        ''' Same shape as the card lookup, but the body carries identity traits instead of a
        ''' beneficiary record. The reply carries the same result element type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecTraitsIdentite", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function rechercherInsAvecTraitsIdentite(ByVal request As rechercherInsAvecTraitsIdentite) As rechercherInsAvecTraitsIdentiteResponse
        
        ''' <summary>
        ''' Task-based twin of the traits lookup, paired with it by name and by the identical Action
        ''' string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecTraitsIdentite", ReplyAction:="*")>  _
        Function rechercherInsAvecTraitsIdentiteAsync(ByVal request As rechercherInsAvecTraitsIdentite) As System.Threading.Tasks.Task(Of rechercherInsAvecTraitsIdentiteResponse)
        
    End Interface
    
    ''' <summary>
    ''' Typed proxy in which each contract method forwards to the channel that ClientBase builds
    ''' from the chosen endpoint. No request shaping or error handling happens here, so
    ''' communication exceptions and faults from the channel reach the caller as thrown.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class CIRServiceClient
        Inherits System.ServiceModel.ClientBase(Of ICIRService)
        Implements ICIRService
        
        ''' <summary>
        ''' Uses the endpoint configured for this contract. ClientBase throws if the configuration
        ''' holds no such endpoint or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a configured endpoint by its name attribute, keeping both its binding and its
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding and behaviours of the named endpoint but replaces its address with the
        ''' given URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, except that an EndpointAddress can also carry an identity
        ''' and address headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Bypasses configuration entirely. Security mode, timeouts and message size limits come
        ''' only from the binding object passed in.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' ClientBase opens the channel on first use. Once a call faults the channel, later calls
        ''' on this client fail as well, so the caller must Abort it and create a new client.
        ''' </summary>
        Public Function rechercherInsAvecCarteVitale(ByVal request As rechercherInsAvecCarteVitale) As rechercherInsAvecCarteVitaleResponse Implements ICIRService.rechercherInsAvecCarteVitale
            Return MyBase.Channel.rechercherInsAvecCarteVitale(request)
        End Function
        
        Public Function rechercherInsAvecCarteVitaleAsync(ByVal request As rechercherInsAvecCarteVitale) As System.Threading.Tasks.Task(Of rechercherInsAvecCarteVitaleResponse) Implements ICIRService.rechercherInsAvecCarteVitaleAsync
            ' Returns the task of the channel without awaiting it, so transport errors and SOAP
            ' faults surface only when the caller awaits the task.
            Return MyBase.Channel.rechercherInsAvecCarteVitaleAsync(request)
        End Function
        
        ''' <summary>
        ''' Blocks the calling thread until the reply to the traits lookup or a fault arrives.
        ''' </summary>
        Public Function rechercherInsAvecTraitsIdentite(ByVal request As rechercherInsAvecTraitsIdentite) As rechercherInsAvecTraitsIdentiteResponse Implements ICIRService.rechercherInsAvecTraitsIdentite
            Return MyBase.Channel.rechercherInsAvecTraitsIdentite(request)
        End Function
        
        ''' <summary>
        ''' Shares the same underlying channel as the synchronous methods, so a fault raised here
        ''' also affects them.
        ''' </summary>
        Public Function rechercherInsAvecTraitsIdentiteAsync(ByVal request As rechercherInsAvecTraitsIdentite) As System.Threading.Tasks.Task(Of rechercherInsAvecTraitsIdentiteResponse) Implements ICIRService.rechercherInsAvecTraitsIdentiteAsync
            Return MyBase.Channel.rechercherInsAvecTraitsIdentiteAsync(request)
        End Function
        
    End Class
    
    ''' <summary>
    ''' Request message for the card lookup. With IsWrapped false, the single body member sits
    ''' directly under the SOAP Body with no operation wrapper element. Each MessageHeader field
    ''' becomes its own SOAP header in the namespace given.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class rechercherInsAvecCarteVitale
        
        ''' <summary>
        ''' WS-Security header whose value is an array of SAML assertions. Without
        ''' MessageHeaderArray, the array is written as one Security header containing the
        ''' assertions rather than as separate headers.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As AssertionType()
        
        ''' <summary>
        ''' Context header serialized under its own namespace, apart from the body and the other
        ''' headers.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        ''' <summary>
        ''' WS-Addressing message identifier header. Nothing in this class fills it, so the caller
        ''' must set it per request if the service needs it.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' A second context header, set independently of the one above.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
        Public ContexteBAM As ContexteBAM
        
        ''' <summary>
        ''' The only body part. Order 0 makes it the first, and only, element under the SOAP Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.cnamts.fr/INSiRecVit", Order:=0)>  _
        Public RECVITALE As Beneficiaire
        
        ''' <summary>
        ''' Leaves every header and the body as Nothing, so each must be assigned before the message
        ''' is sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all four headers and the body in one call. It stores the references given, so
        ''' later changes to those objects still appear in the message when it is serialized.
        ''' </summary>
        Public Sub New(ByVal Security As AssertionType(), ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal RECVITALE As Beneficiaire)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.ContexteBAM = ContexteBAM
            Me.RECVITALE = RECVITALE
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for the card lookup. Because no headers are mapped, any headers the service
    ''' returns are not exposed through this class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class rechercherInsAvecCarteVitaleResponse
        
        ''' <summary>
        ''' The result body element, whose contents Resultat keeps as raw XML rather than typed
        ''' fields.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.cnamts.fr/INSiResultat", Order:=0)>  _
        Public RESULTAT As Resultat
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Wraps an existing Resultat without copying it.
        ''' </summary>
        Public Sub New(ByVal RESULTAT As Resultat)
            MyBase.New
            Me.RESULTAT = RESULTAT
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the traits lookup. It carries the same four headers as the card request,
    ''' and only the body part differs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class rechercherInsAvecTraitsIdentite
        
        ''' <summary>
        ''' Header fields match the card request field for field, so one set of assertion and
        ''' context objects can be reused for both lookups.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As AssertionType()
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
        Public ContexteBAM As ContexteBAM
        
        ''' <summary>
        ''' Body part holding the identity traits, written directly under the SOAP Body because the
        ''' contract is unwrapped.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.cnamts.fr/INSiRecSans", Order:=0)>  _
        Public RECSANSVITALE As TraitsDIdentite1
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes its arguments in the same order as the constructor of the card request, with the
        ''' traits in last position.
        ''' </summary>
        Public Sub New(ByVal Security As AssertionType(), ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal RECSANSVITALE As TraitsDIdentite1)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.ContexteBAM = ContexteBAM
            Me.RECSANSVITALE = RECSANSVITALE
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for the traits lookup. Its body uses the same Resultat type as the card reply, so one
    ''' reading routine can handle both.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class rechercherInsAvecTraitsIdentiteResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.cnamts.fr/INSiResultat", Order:=0)>  _
        Public RESULTAT As Resultat
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal RESULTAT As Resultat)
            MyBase.New
            Me.RESULTAT = RESULTAT
        End Sub
    End Class
    
    ''' <summary>
    ''' Beneficiary record sent in the body of the card request. XmlSerializer writes the properties
    ''' as child elements in ascending Order, and once Order appears on one member it must appear on
    ''' every serialized member. Birth date and rank are plain strings, so no format is checked
    ''' before sending.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiRecVit")>  _
    Public Class Beneficiaire
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Private backing fields are reached only through the properties, so every change passes
        ''' through the notification in the setter.
        ''' </summary>
        Private nomNaissanceField As String
        
        Private matriculeIndividuField As Matricule
        
        Private matriculeODField As Matricule
        
        Private dateNaissanceField As String
        
        Private rangNaissanceField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NomNaissance() As String
            Get
                Return Me.nomNaissanceField
            End Get
            Set
                ' Assigns the value and notifies even when it equals the old one, so listeners
                ' receive an event on every assignment.
                Me.nomNaissanceField = value
                Me.RaisePropertyChanged("NomNaissance")
            End Set
        End Property
        
        ''' <summary>
        ''' Both identifier properties share the Matricule shape but serialize as separate elements.
        ''' When one is Nothing, XmlSerializer omits its element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property MatriculeIndividu() As Matricule
            Get
                Return Me.matriculeIndividuField
            End Get
            Set
                Me.matriculeIndividuField = value
                Me.RaisePropertyChanged("MatriculeIndividu")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property MatriculeOD() As Matricule
            Get
                Return Me.matriculeODField
            End Get
            Set
                Me.matriculeODField = value
                Me.RaisePropertyChanged("MatriculeOD")
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as text, so the caller must supply the date exactly as the service expects; nothing
        ''' here converts or validates it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property DateNaissance() As String
            Get
                Return Me.dateNaissanceField
            End Get
            Set
                Me.dateNaissanceField = value
                Me.RaisePropertyChanged("DateNaissance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property RangNaissance() As String
            Get
                Return Me.rangNaissanceField
            End Get
            Set
                Me.rangNaissanceField = value
                Me.RaisePropertyChanged("RangNaissance")
            End Set
        End Property
        
        ''' <summary>
        ''' INotifyPropertyChanged lets bound views refresh when any setter runs.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so no null check is needed.
            ' Being Protected, it also lets a derived class notify for its own properties.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Two-part identifier used by both identifier properties of Beneficiaire. Both parts are
    ''' strings, so leading zeros and length are kept exactly as assigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiTypes")>  _
    Public Class Matricule
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private numIdentifiantField As String
        
        Private cleField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NumIdentifiant() As String
            Get
                Return Me.numIdentifiantField
            End Get
            Set
                Me.numIdentifiantField = value
                Me.RaisePropertyChanged("NumIdentifiant")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 places Cle after NumIdentifiant in the serialized element.
        ''' </summary>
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
    ''' Traits record sent in the body of the traits request. It follows the same ordered-element
    ''' and notification pattern as Beneficiaire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiRecSans")>  _
    Public Class TraitsDIdentite1
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nomNaissanceField As String
        
        ''' <summary>
        ''' Because the array carries a plain XmlElement attribute, each entry becomes a repeated
        ''' Prenom element with no wrapper. For example, {"A", "B"} gives two Prenom elements in
        ''' that order, and Nothing or an empty array writes none.
        ''' </summary>
        Private prenomField() As String
        
        Private sexeField As String
        
        Private dateNaissanceField As String
        
        Private lieuNaissanceField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NomNaissance() As String
            Get
                Return Me.nomNaissanceField
            End Get
            Set
                Me.nomNaissanceField = value
                Me.RaisePropertyChanged("NomNaissance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Prenom() As String()
            Get
                Return Me.prenomField
            End Get
            Set
                ' Stores the array reference itself. Replacing an element inside the array
                ' afterwards raises no event, because only assigning the property does.
                Me.prenomField = value
                Me.RaisePropertyChanged("Prenom")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Sexe() As String
            Get
                Return Me.sexeField
            End Get
            Set
                ' Passed through unchanged, with no check on allowed values.
                Me.sexeField = value
                Me.RaisePropertyChanged("Sexe")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property DateNaissance() As String
            Get
                Return Me.dateNaissanceField
            End Get
            Set
                Me.dateNaissanceField = value
                Me.RaisePropertyChanged("DateNaissance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property LieuNaissance() As String
            Get
                Return Me.lieuNaissanceField
            End Get
            Set
                Me.lieuNaissanceField = value
                Me.RaisePropertyChanged("LieuNaissance")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' SAML assertion holder that maps no named fields. XmlAnyElement keeps the child elements and
    ''' XmlAnyAttribute keeps the attributes as raw XML nodes, so the content of the assertion
    ''' passes through without this code interpreting it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:oasis:names:tc:SAML:2.0:assertion")>  _
    Public Class AssertionType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Child elements of the assertion are collected here in document order, whatever their
        ''' namespace.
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
        ''' Attributes of the assertion element itself land here.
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
    
    ''' <summary>
    ''' Result holder using the same raw XML capture as AssertionType. Callers read the response by
    ''' walking Any and AnyAttr, since no typed fields exist, and should test them for Nothing
    ''' before iterating.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiResultat")>  _
    Public Class Resultat
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Each child element of the result is kept here as an XmlElement, including elements in
        ''' namespaces this code never names.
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
            ' Passes the property name given by each setter, so a listener can tell whether Any or
            ' AnyAttr changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
