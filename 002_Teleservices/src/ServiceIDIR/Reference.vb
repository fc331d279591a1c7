Option Strict Off
Option Explicit On

Namespace ServiceIDIR
    
    ''' <summary>
    ''' Service contract for a single identity-check operation. ConfigurationName is the value an
    ''' endpoint's contract attribute in the application configuration must carry for
    ''' DIRServiceClient to find that endpoint. Renaming the interface alone leaves configuration
    ''' working, but changing this value breaks it. The operation is declared once in blocking form
    ''' and once in Task form with the same Action, which is how WCF treats the two as one operation
    ''' on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.cnamts.fr/webservice", ConfigurationName:="ServiceIDIR.IDIRService")>  _
    Public Interface IDIRService
        
        ''' <summary>
        ''' XmlSerializerFormat makes WCF serialize the messages with XmlSerializer rather than the
        ''' data-contract serializer, so the XmlElement Order values and XmlType namespaces on the
        ''' classes below decide the XML actually sent. SupportFaults lets SOAP fault details be
        ''' read with that same serializer. ReplyAction "*" accepts a reply whatever its action
        ''' value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:verifierInsAvecTraitsIdentite", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function verifierInsAvecTraitsIdentite(ByVal request As verifierInsAvecTraitsIdentite) As verifierInsAvecTraitsIdentiteResponse
        
        ''' <summary>
        ''' Task-returning twin of the blocking call, sharing its Action. Awaiting it yields the
        ''' same response object, or raises the same exceptions, without holding the calling thread
        ''' while the reply is pending.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:verifierInsAvecTraitsIdentite", ReplyAction:="*")>  _
        Function verifierInsAvecTraitsIdentiteAsync(ByVal request As verifierInsAvecTraitsIdentite) As System.Threading.Tasks.Task(Of verifierInsAvecTraitsIdentiteResponse)
        
    End Interface
    
    ''' <summary>
    ''' Proxy over the contract: each method forwards to ClientBase's Channel, which ClientBase
    ''' builds from the chosen binding and address and opens on first use. After a communication
    ''' failure the channel is Faulted and later calls on the same instance fail too, so a new
    ''' client is needed. Close or abort each instance when done so its connection is released.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class DIRServiceClient
        Inherits System.ServiceModel.ClientBase(Of IDIRService)
        Implements IDIRService
        
        ''' <summary>
        ''' Takes binding and address from the endpoint in configuration whose contract is
        ''' ServiceIDIR.IDIRService. Construction throws if no such endpoint exists, or if several
        ''' match, since nothing here picks one of them.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the configured endpoint by its name attribute, which is the way to choose when
        ''' several endpoints share this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the named endpoint's binding and behaviors but sends to remoteAddress instead of
        ''' the configured address. The string must be a valid absolute URI, otherwise building the
        ''' EndpointAddress from it throws.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, but with the address already built, so the caller can attach an
        ''' identity or address headers to it.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code, with no configuration entry read. The binding given
        ''' must match what the service expects, transport settings included, because nothing else
        ''' supplies them.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Blocks until the reply arrives or the binding's send timeout expires. The request's
        ''' header fields become SOAP headers and VERIFICATION becomes the body. A SOAP fault from
        ''' the service surfaces as a FaultException; a transport failure surfaces as a
        ''' CommunicationException or a TimeoutException.
        ''' </summary>
        Public Function verifierInsAvecTraitsIdentite(ByVal request As verifierInsAvecTraitsIdentite) As verifierInsAvecTraitsIdentiteResponse Implements IDIRService.verifierInsAvecTraitsIdentite
            Return MyBase.Channel.verifierInsAvecTraitsIdentite(request)
        End Function
        
        ''' <summary>
        ''' Returns a Task at once; the exceptions that the blocking call would throw arrive when
        ''' the Task is awaited instead of at this call.
        ''' </summary>
        Public Function verifierInsAvecTraitsIdentiteAsync(ByVal request As verifierInsAvecTraitsIdentite) As System.Threading.Tasks.Task(Of verifierInsAvecTraitsIdentiteResponse) Implements IDIRService.verifierInsAvecTraitsIdentiteAsync
            Return MyBase.Channel.verifierInsAvecTraitsIdentiteAsync(request)
        End Function
        
    End Class
    
    ''' <summary>
    ''' Request message for the identity check. IsWrapped false means no operation wrapper element
    ''' is written: the single body member goes straight into the SOAP body. Each MessageHeader
    ''' field becomes its own SOAP header element, in the namespace given on that field.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class verifierInsAvecTraitsIdentite
        
        ''' <summary>
        ''' Header in the WS-Security namespace holding SAML assertions. AssertionType passes
        ''' arbitrary XML through, so whatever builds the request must supply complete assertion
        ''' elements; nothing in these classes constructs or checks them.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As AssertionType()
        
        ''' <summary>
        ''' Each context header carries its own namespace, and the field name gives the header
        ''' element name, so renaming a field changes the header the service receives.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        ''' <summary>
        ''' WS-Addressing header whose value comes only from this field. Nothing in these classes
        ''' fills it in.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
        Public ContexteBAM As ContexteBAM
        
        ''' <summary>
        ''' The only body part, in the INSiVerif namespace. With a single body member, Order has
        ''' nothing else to sort against, and the element name comes from the field name
        ''' VERIFICATION.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.cnamts.fr/INSiVerif", Order:=0)>  _
        Public VERIFICATION As Requete
        
        ''' <summary>
        ''' Empty instance to be filled field by field; every header and the body start as Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the five parts as given, with no copying or checks; the parameters list the
        ''' headers first, then the body.
        ''' </summary>
        Public Sub New(ByVal Security As AssertionType(), ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal VERIFICATION As Requete)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.ContexteBAM = ContexteBAM
            Me.VERIFICATION = VERIFICATION
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message. It is unwrapped, so the RESULTAT body element in the INSiResultat namespace
    ''' maps onto the one field. No headers are declared, so any headers the service returns are not
    ''' exposed through this class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class verifierInsAvecTraitsIdentiteResponse
        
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
    ''' Body content of the request. Like every data class in this file, it is written by
    ''' XmlSerializer, where Order fixes the element sequence. Each setter raises PropertyChanged so
    ''' that listeners can observe changes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiVerif")>  _
    Public Class Requete
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private individuVerifieField As Individu
        
        ''' <summary>
        ''' The setter stores the value and then notifies, with no equality check, so assigning the
        ''' same value still raises PropertyChanged. The event fires on whatever thread runs the
        ''' setter, including while XmlSerializer fills the object during deserialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IndividuVerifie() As Individu
            Get
                Return Me.individuVerifieField
            End Get
            Set
                Me.individuVerifieField = value
                Me.RaisePropertyChanged("IndividuVerifie")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so the setters need no null check.
        ''' The string passed must match the property name for listeners that filter by name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Identifies the person to check. XmlSerializer writes INSFourni before
    ''' TraitsIdentiteIndividu, following their Order values, and omits either element when its
    ''' property is Nothing, since no IsNullable is set. Nothing here requires either of them to be
    ''' filled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiVerif")>  _
    Public Class Individu
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private iNSFourniField As IdentifiantNationalSante
        
        Private traitsIdentiteIndividuField As TraitsDIdentite
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property INSFourni() As IdentifiantNationalSante
            Get
                Return Me.iNSFourniField
            End Get
            Set
                Me.iNSFourniField = value
                Me.RaisePropertyChanged("INSFourni")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property TraitsIdentiteIndividu() As TraitsDIdentite
            Get
                Return Me.traitsIdentiteIndividuField
            End Get
            Set
                Me.traitsIdentiteIndividuField = value
                Me.RaisePropertyChanged("TraitsIdentiteIndividu")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Its XmlType namespace, INSiTypes, differs from the INSiVerif namespace of Individu. The
    ''' INSFourni element itself stays in the parent's namespace, while its IdIndividu and OID
    ''' children are written in INSiTypes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiTypes")>  _
    Public Class IdentifiantNationalSante
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private idIndividuField As Matricule
        
        Private oIDField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdIndividu() As Matricule
            Get
                Return Me.idIndividuField
            End Get
            Set
                Me.idIndividuField = value
                Me.RaisePropertyChanged("IdIndividu")
            End Set
        End Property
        
        ''' <summary>
        ''' Plain string, written exactly as given with no format check; when it is Nothing the
        ''' element is left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property OID() As String
            Get
                Return Me.oIDField
            End Get
            Set
                Me.oIDField = value
                Me.RaisePropertyChanged("OID")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the identifier number and its key as separate strings, so leading zeros survive.
    ''' Nothing here checks that the key matches the number. NumIdentifiant is written before Cle,
    ''' both in the INSiTypes namespace.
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
    ''' Identity traits, written in the order NomNaissance, ListePrenom, Sexe, DateNaissance,
    ''' LieuNaissance. All five are strings, so the serializer applies no date or code formatting:
    ''' DateNaissance and Sexe go out exactly as the caller formats them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cnamts.fr/INSiVerif")>  _
    Public Class TraitsDIdentite
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nomNaissanceField As String
        
        Private listePrenomField As String
        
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
        Public Property ListePrenom() As String
            Get
                Return Me.listePrenomField
            End Get
            Set
                Me.listePrenomField = value
                Me.RaisePropertyChanged("ListePrenom")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Sexe() As String
            Get
                Return Me.sexeField
            End Get
            Set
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
    ''' XmlAnyElement and XmlAnyAttribute make the serializer keep every child element and attribute
    ''' as raw XmlElement and XmlAttribute objects. An assertion therefore passes through unchanged
    ''' and unvalidated in both directions.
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same pass-through shape as AssertionType: the reply's result content is never mapped to
    ''' typed fields, so callers must read the XmlElement array themselves. Any and AnyAttr stay
    ''' Nothing until the deserializer or a caller sets them.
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
