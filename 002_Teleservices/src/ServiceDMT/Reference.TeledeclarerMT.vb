Option Strict Off
Option Explicit On

Namespace ServiceDMT
    
    ''' <summary>
    ''' Contract for the single TeledeclarerMT exchange. ConfigurationName "ServiceDMT.DMTService"
    ''' is the contract name that client endpoints in configuration must reference. Every request
    ''' goes out with the SOAP action urn:MT:2.1.0:TeledeclarerMT, and a reply is accepted whatever
    ''' its action.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.InterRegimes.fr/DeclarationMedecinTraitant", ConfigurationName:="ServiceDMT.DMTService")>  _
    Public Interface DMTService
        
        ''' <summary>
        ''' The operation uses the XmlSerializer format with SupportFaults but declares no
        ''' FaultContract, so a service fault reaches the caller as a plain FaultException with no
        ''' typed detail.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:2.1.0:TeledeclarerMT", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function TeledeclarerMT(ByVal request As TeledeclarerMTRequest) As TeledeclarerMTResponse
        
        ''' <summary>
        ''' It shares its action with TeledeclarerMT, and WCF pairs the two by name into one
        ''' operation, so both send identical messages; the returned task fails with the exception
        ''' the blocking call would have thrown.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:2.1.0:TeledeclarerMT", ReplyAction:="*")>  _
        Function TeledeclarerMTAsync(ByVal request As TeledeclarerMTRequest) As System.Threading.Tasks.Task(Of TeledeclarerMTResponse)
        
    End Interface
    
    ''' <summary>
    ''' ClientBase builds a channel for DMTService from the chosen endpoint and opens it on first
    ''' use, and each call below forwards to that channel. The instance holds a communication object
    ''' that is released by Close, or by Abort once the channel has faulted.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class DMTServiceClient
        Inherits System.ServiceModel.ClientBase(Of DMTService)
        Implements DMTService
        
        ''' <summary>
        ''' Takes the endpoint declared in application configuration for the contract
        ''' ServiceDMT.DMTService; construction fails if configuration holds no such endpoint, or
        ''' more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a configured endpoint by name, for configurations that declare several endpoints
        ''' for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the binding and behaviors of the named endpoint but sends to remoteAddress instead
        ''' of the configured address; the string is turned into an EndpointAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as above, with the address given as an EndpointAddress, which can also carry
        ''' identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint from the binding and address given here, with no endpoint entry
        ''' needed in configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Explicit request form: whoever fills the TeledeclarerMTRequest controls all four headers
        ''' and the body. The call blocks until a reply arrives or the binding's send timeout
        ''' elapses.
        ''' </summary>
        Public Function TeledeclarerMT(ByVal request As TeledeclarerMTRequest) As TeledeclarerMTResponse Implements DMTService.TeledeclarerMT
            Return MyBase.Channel.TeledeclarerMT(request)
        End Function
        
        ''' <summary>
        ''' Non-blocking form of the call above, sent over the same channel.
        ''' </summary>
        Public Function TeledeclarerMTAsync(ByVal request As TeledeclarerMTRequest) As System.Threading.Tasks.Task(Of TeledeclarerMTResponse) Implements DMTService.TeledeclarerMTAsync
            Return MyBase.Channel.TeledeclarerMTAsync(request)
        End Function
        
        ''' <summary>
        ''' Flattened form: the caller passes the four headers and the declaration body as separate
        ''' arguments and never builds a TeledeclarerMTRequest, and only the body of the reply comes
        ''' back, so reply headers are not exposed here. The body parameter has a 1 suffix because
        ''' TeledeclarerMT is already the method's name.
        ''' </summary>
        Public Function TeledeclarerMT(ByVal ContexteLPS As ContexteLPS, ByVal ContexteBAM As ContexteBAM, ByVal Security As SecurityHeaderType, ByVal MessageID As AttributedURIType, ByVal TeledeclarerMT1 As type_teledeclarerMT) As type_teledeclarerMTResponse
            ' Each argument lands in the field with the same header or body role, mirroring the
            ' five-argument TeledeclarerMTRequest constructor, so an argument passed as Nothing
            ' leaves its field Nothing.
            Dim inValue As TeledeclarerMTRequest = New TeledeclarerMTRequest()
            inValue.ContexteLPS = ContexteLPS
            inValue.ContexteBAM = ContexteBAM
            inValue.Security = Security
            inValue.MessageID = MessageID
            inValue.TeledeclarerMT = TeledeclarerMT1
            ' The call goes through the interface rather than straight to Channel, so it reaches
            ' the same implementation as a caller who holds a DMTService.
            Dim retVal As TeledeclarerMTResponse = CType(Me,DMTService).TeledeclarerMT(inValue)
            ' Only the typed body is returned. For example, a reply whose TeledeclarerMTResponse
            ' element holds two child elements gives a type_teledeclarerMTResponse whose Any array
            ' has two XmlElement entries.
            Return retVal.TeledeclarerMTResponse1
        End Function
        
    End Class
    
    ''' <summary>
    ''' With IsWrapped:=False the body is just the single TeledeclarerMT element, while the four
    ''' fields marked MessageHeader travel as separate SOAP headers, each qualified by the namespace
    ''' given on it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class TeledeclarerMTRequest
        
        ''' <summary>
        ''' The two context headers are serialized from ContexteLPS and ContexteBAM in their own
        ''' namespaces; this class neither checks nor fills them.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
        Public ContexteBAM As ContexteBAM
        
        ''' <summary>
        ''' Written as an ordinary message header in the WS-Security 1.0 namespace from whatever the
        ''' SecurityHeaderType holds; its content is supplied by the caller, not by this class.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        ''' <summary>
        ''' The WS-Addressing MessageID is likewise written as an ordinary header from the
        ''' AttributedURIType the caller supplies.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' This is the only body member. No Name is given, so its element is named TeledeclarerMT
        ''' in the DeclarationMedecinTraitant namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.InterRegimes.fr/DeclarationMedecinTraitant", Order:=0)>  _
        Public TeledeclarerMT As type_teledeclarerMT
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets all five members in one step; the flattened client overload fills the same fields
        ''' one at a time.
        ''' </summary>
        Public Sub New(ByVal ContexteLPS As ContexteLPS, ByVal ContexteBAM As ContexteBAM, ByVal Security As SecurityHeaderType, ByVal MessageID As AttributedURIType, ByVal TeledeclarerMT As type_teledeclarerMT)
            MyBase.New
            Me.ContexteLPS = ContexteLPS
            Me.ContexteBAM = ContexteBAM
            Me.Security = Security
            Me.MessageID = MessageID
            Me.TeledeclarerMT = TeledeclarerMT
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message, unwrapped: the body element TeledeclarerMTResponse maps onto the suffixed
    ''' field through Name, because the class itself carries the bare name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class TeledeclarerMTResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="TeledeclarerMTResponse", [Namespace]:="http://www.InterRegimes.fr/DeclarationMedecinTraitant", Order:=0)>  _
        Public TeledeclarerMTResponse1 As type_teledeclarerMTResponse
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal TeledeclarerMTResponse1 As type_teledeclarerMTResponse)
            MyBase.New
            Me.TeledeclarerMTResponse1 = TeledeclarerMTResponse1
        End Sub
    End Class
    
    ''' <summary>
    ''' XmlType puts the declaration body in the DeclarationMedecinTraitant namespace, and the
    ''' XmlSerializer qualifies its member elements with that namespace, while the nested types
    ''' declare the Vitale and CPS namespaces for their own children. Order fixes the sequence
    ''' donneesVitale then donneesCPS, and the XmlSerializer requires Order on every element member
    ''' once any member has it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.InterRegimes.fr/DeclarationMedecinTraitant")>  _
    Public Class type_teledeclarerMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Values live in backing fields and are reached only through the properties, so that every
        ''' assignment raises PropertyChanged.
        ''' </summary>
        Private donneesVitaleField As type_donnees_vitale
        
        Private donneesCPSField As type_donnees_CPS
        
        ''' <summary>
        ''' Element 0 in the sequence; when the value is Nothing the element is left out of the XML
        ''' rather than written empty.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property donneesVitale() As type_donnees_vitale
            Get
                Return Me.donneesVitaleField
            End Get
            Set
                ' The value is stored before notifying, so a handler that reads donneesVitale
                ' during the event sees the new value.
                Me.donneesVitaleField = value
                Me.RaisePropertyChanged("donneesVitale")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property donneesCPS() As type_donnees_CPS
            Get
                Return Me.donneesCPSField
            End Get
            Set
                Me.donneesCPSField = value
                Me.RaisePropertyChanged("donneesCPS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each setter calls this with its own property name after storing the value. It fires even
        ''' when the new value equals the old one, and RaiseEvent does nothing when no handler is
        ''' attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply body is kept as raw XML: XmlAnyElement collects every child element into Any and
    ''' XmlAnyAttribute collects every attribute into AnyAttr, so reading the result means walking
    ''' those XmlElement and XmlAttribute arrays. Nothing here checks their content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.InterRegimes.fr/DeclarationMedecinTraitant")>  _
    Public Class type_teledeclarerMTResponse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Element 0 with no name filter, so child elements of any name and namespace land here in
        ''' document order. Only assigning a new array raises PropertyChanged; changing an entry
        ''' inside the current array does not.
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
        ''' Attributes of any name are collected here, kept as XmlAttribute nodes and left unparsed.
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
    ''' Content of donneesVitale, in the Vitale namespace: carte, contratAMO and beneficiaire are
    ''' written in that order, and any member that is Nothing is left out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_donnees_vitale
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private carteField As type_support_carte
        
        Private contratAMOField As type_contratAMO
        
        Private beneficiaireField As type_beneficiaire
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property carte() As type_support_carte
            Get
                Return Me.carteField
            End Get
            Set
                Me.carteField = value
                Me.RaisePropertyChanged("carte")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property contratAMO() As type_contratAMO
            Get
                Return Me.contratAMOField
            End Get
            Set
                Me.contratAMOField = value
                Me.RaisePropertyChanged("contratAMO")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property beneficiaire() As type_beneficiaire
            Get
                Return Me.beneficiaireField
            End Get
            Set
                Me.beneficiaireField = value
                Me.RaisePropertyChanged("beneficiaire")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries only the nature attribute. type_nature is a non-nullable enum with no Specified
    ''' companion, so the attribute is always written; a type_support_carte whose nature was never
    ''' set goes out as nature="R", the enum's first member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_support_carte
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private natureField As type_nature
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property nature() As type_nature
            Get
                Return Me.natureField
            End Get
            Set
                Me.natureField = value
                Me.RaisePropertyChanged("nature")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Writes the identite element, then porteur as an attribute. porteur is a plain String written
    ''' as given, and a Nothing value leaves the attribute out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_beneficiaire
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identiteField As type_identite
        
        Private porteurField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property identite() As type_identite
            Get
                Return Me.identiteField
            End Get
            Set
                Me.identiteField = value
                Me.RaisePropertyChanged("identite")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property porteur() As String
            Get
                Return Me.porteurField
            End Get
            Set
                Me.porteurField = value
                Me.RaisePropertyChanged("porteur")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Writes NIRcertifie, nomDetaille and dateNaissance in order 0 to 2. NIRcertifie and
    ''' dateNaissance need their own types because each pairs text content with attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_identite
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nIRcertifieField As type_NIRcertifie
        
        Private nomDetailleField As type_nomDetaille
        
        Private dateNaissanceField As type_naissance
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NIRcertifie() As type_NIRcertifie
            Get
                Return Me.nIRcertifieField
            End Get
            Set
                Me.nIRcertifieField = value
                Me.RaisePropertyChanged("NIRcertifie")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property nomDetaille() As type_nomDetaille
            Get
                Return Me.nomDetailleField
            End Get
            Set
                Me.nomDetailleField = value
                Me.RaisePropertyChanged("nomDetaille")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property dateNaissance() As type_naissance
            Get
                Return Me.dateNaissanceField
            End Get
            Set
                Me.dateNaissanceField = value
                Me.RaisePropertyChanged("dateNaissance")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Value is the element's text and rang is an attribute. Both are strings, so the text goes out
    ''' exactly as assigned, with no date parsing or format check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_naissance
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private rangField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' An attribute written as given; a Nothing value leaves it out.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rang() As String
            Get
                Return Me.rangField
            End Get
            Set
                Me.rangField = value
                Me.RaisePropertyChanged("rang")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The text Value and the cle attribute are strings written as given, and dateCertification is
    ''' an xs:date attribute gated by dateCertificationSpecified.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_NIRcertifie
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private cleField As String
        
        ''' <summary>
        ''' An unassigned Date holds Date.MinValue; it reaches the XML only when
        ''' dateCertificationSpecified is True.
        ''' </summary>
        Private dateCertificationField As Date
        
        Private dateCertificationSpecifiedField As Boolean
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                Me.cleField = value
                Me.RaisePropertyChanged("cle")
            End Set
        End Property
        
        ''' <summary>
        ''' DataType "date" writes only the date part in xs:date form, dropping any time of day. The
        ''' attribute is written only when dateCertificationSpecified is True, so assigning this
        ''' property with the flag left False sends no attribute at all.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="date")>  _
        Public Property dateCertification() As Date
            Get
                Return Me.dateCertificationField
            End Get
            Set
                Me.dateCertificationField = value
                Me.RaisePropertyChanged("dateCertification")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag off the wire. The XmlSerializer finds it by its name pattern
        ''' to decide whether dateCertification is written, and sets it to True when reading XML
        ''' that has the attribute. Neither setter updates the other, so the two must be set
        ''' together.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dateCertificationSpecified() As Boolean
            Get
                Return Me.dateCertificationSpecifiedField
            End Get
            Set
                Me.dateCertificationSpecifiedField = value
                Me.RaisePropertyChanged("dateCertificationSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Four string elements in the order nomFamille, nomUsuel, nomUsage, prenom: a Nothing string
    ''' is omitted, and an empty string is written as an empty element. civilite is carried as an
    ''' attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_nomDetaille
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nomFamilleField As String
        
        Private nomUsuelField As String
        
        Private nomUsageField As String
        
        Private prenomField As String
        
        Private civiliteField As long_civilite
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property nomFamille() As String
            Get
                Return Me.nomFamilleField
            End Get
            Set
                Me.nomFamilleField = value
                Me.RaisePropertyChanged("nomFamille")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property nomUsuel() As String
            Get
                Return Me.nomUsuelField
            End Get
            Set
                Me.nomUsuelField = value
                Me.RaisePropertyChanged("nomUsuel")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property nomUsage() As String
            Get
                Return Me.nomUsageField
            End Get
            Set
                Me.nomUsageField = value
                Me.RaisePropertyChanged("nomUsage")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property prenom() As String
            Get
                Return Me.prenomField
            End Get
            Set
                Me.prenomField = value
                Me.RaisePropertyChanged("prenom")
            End Set
        End Property
        
        ''' <summary>
        ''' civilite is a non-nullable enum attribute with no Specified flag, so it is always
        ''' written. An unset value is Item1 and goes out as civilite="1".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property civilite() As long_civilite
            Get
                Return Me.civiliteField
            End Get
            Set
                Me.civiliteField = value
                Me.RaisePropertyChanged("civilite")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' matriculeAssure is written before organismeAMO, both in the Vitale namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_contratAMO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private matriculeAssureField As type_NIR_cle_required
        
        Private organismeAMOField As type_organisme
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property matriculeAssure() As type_NIR_cle_required
            Get
                Return Me.matriculeAssureField
            End Get
            Set
                Me.matriculeAssureField = value
                Me.RaisePropertyChanged("matriculeAssure")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property organismeAMO() As type_organisme
            Get
                Return Me.organismeAMOField
            End Get
            Set
                Me.organismeAMOField = value
                Me.RaisePropertyChanged("organismeAMO")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as type_NIRcertifie without the date: a cle attribute plus text, both plain
    ''' strings. This class does not require cle to be present, and a Nothing cle simply leaves the
    ''' attribute out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_NIR_cle_required
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private cleField As String
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                Me.cleField = value
                Me.RaisePropertyChanged("cle")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Three string code elements are written in the order codeRegime, codeCaisse, codeCentre,
    ''' passed through untouched with no padding or length check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Class type_organisme
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeRegimeField As String
        
        Private codeCaisseField As String
        
        Private codeCentreField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property codeRegime() As String
            Get
                Return Me.codeRegimeField
            End Get
            Set
                Me.codeRegimeField = value
                Me.RaisePropertyChanged("codeRegime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property codeCaisse() As String
            Get
                Return Me.codeCaisseField
            End Get
            Set
                Me.codeCaisseField = value
                Me.RaisePropertyChanged("codeCaisse")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property codeCentre() As String
            Get
                Return Me.codeCentreField
            End Get
            Set
                Me.codeCentreField = value
                Me.RaisePropertyChanged("codeCentre")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Root of donneesCPS in the CPS namespace, holding one porteur element. This porteur is a
    ''' type_porteur element, not the String attribute of the same name on type_beneficiaire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Public Class type_donnees_CPS
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private porteurField As type_porteur
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property porteur() As type_porteur
            Get
                Return Me.porteurField
            End Get
            Set
                Me.porteurField = value
                Me.RaisePropertyChanged("porteur")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Two name strings come first, then the situationExercice element, all in the CPS namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Public Class type_porteur
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nomPatronymiqueField As String
        
        Private prenomUsuelField As String
        
        Private situationExerciceField As type_situationExercice
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property nomPatronymique() As String
            Get
                Return Me.nomPatronymiqueField
            End Get
            Set
                Me.nomPatronymiqueField = value
                Me.RaisePropertyChanged("nomPatronymique")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property prenomUsuel() As String
            Get
                Return Me.prenomUsuelField
            End Get
            Set
                Me.prenomUsuelField = value
                Me.RaisePropertyChanged("prenomUsuel")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property situationExercice() As type_situationExercice
            Get
                Return Me.situationExerciceField
            End Get
            Set
                Me.situationExerciceField = value
                Me.RaisePropertyChanged("situationExercice")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' situationExercice, situationFacturation and identifiantFacturation form a chain in which
    ''' each level holds one ordered element, so a caller builds three nested objects to set a
    ''' single identifier.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Public Class type_situationExercice
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private situationFacturationField As type_situationFacturation
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property situationFacturation() As type_situationFacturation
            Get
                Return Me.situationFacturationField
            End Get
            Set
                Me.situationFacturationField = value
                Me.RaisePropertyChanged("situationFacturation")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Public Class type_situationFacturation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identifiantFacturationField As type_identifiantType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property identifiantFacturation() As type_identifiantType
            Get
                Return Me.identifiantFacturationField
            End Get
            Set
                Me.identifiantFacturationField = value
                Me.RaisePropertyChanged("identifiantFacturation")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same cle-plus-text shape as type_NIR_cle_required, but declared in the CPS namespace, so the
    ''' two are distinct XML types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Public Class type_identifiantType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private cleField As String
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                Me.cleField = value
                Me.RaisePropertyChanged("cle")
            End Set
        End Property
        
        ''' <summary>
        ''' The text of the identifiantFacturation element, written as given.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Members are written by name, so type_nature.T appears as nature="T". Declaration order gives
    ''' R the underlying value 0, which makes it the value of a nature never set. Reading any letter
    ''' not listed here makes deserialization fail with an InvalidOperationException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Enum type_nature
        
        R
        
        T
        
        S
        
        M
        
        V
        
        W
        
        Q
        
        D
        
    End Enum
    
    ''' <summary>
    ''' XmlEnum maps each member to a digit string: Item2 is written as civilite="2", and "2" reads
    ''' back as Item2. Item1 has the underlying value 0 and is the default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Enum long_civilite
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
        <System.Xml.Serialization.XmlEnumAttribute("3")>  _
        Item3
        
    End Enum
    
End Namespace
