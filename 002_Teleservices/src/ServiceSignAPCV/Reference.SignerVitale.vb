' Defines the data and message types and the client proxy for one SOAP operation, signerVitale,
' which sends a SignerVitaleReqType body with security, ContexteLPS and MessageID headers and
' receives a SignerVitaleRepType body with a MessageID header. The data classes nest into one
' request tree: SignerVitaleReqType holds ContexteApCVReqType, FactureType and ResumeFactureType,
' and these in turn hold NIRType and ProfessionnelSanteType. XmlSerializer attributes fix the
' element order, choose attribute or element placement and set base64 encoding for byte arrays.
' Every data property setter stores its value and then raises PropertyChanged, so listeners see
' each change. ServiceSIGNClient is the entry point: callers either build a signerVitaleRequest
' themselves or pass its four parts to the convenience overloads, which pack them, call through
' the ServiceSIGN channel and unpack the result.
Namespace ServiceSignAPCV
    
    ''' <summary>
    ''' Carries one value as element text plus a cle attribute; inside FactureType it serializes as
    ''' an element such as &lt;NIRAssure cle="k"&gt;v&lt;/NIRAssure&gt;, with k and v taken from the
    ''' two properties below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class NIRType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing field for cle; when it is Nothing, XmlSerializer writes no cle attribute at all.
        ''' </summary>
        Private cleField As String
        
        ''' <summary>
        ''' Backing field for Value, written as the element's text content rather than as a child
        ''' element.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                ' The setter never compares the old and new values, so assigning the same string
                ' still raises PropertyChanged; every setter in this file behaves this way.
                Me.cleField = value
                Me.RaisePropertyChanged("cle")
            End Set
        End Property
        
        '''<remarks/>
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
        
        ''' <summary>
        ''' Declaring the event makes VB create the hidden PropertyChangedEvent delegate field that
        ''' RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so a derived class can notify for its own properties; the name passed must
        ''' match the property name exactly for listeners that match by name to react.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate into a local first, so a handler removed on another thread
            ' between the test and the call cannot leave a null delegate to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing and the notification is skipped.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class ProfessionnelSanteType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' These fields serialize as child elements in the order IdentifiantFacturation, IdNatPS,
        ''' Nom, as fixed by the Order values on their properties; XmlSerializer rejects the type if
        ''' some element members set Order and others do not, so a new element property needs an
        ''' Order too.
        ''' </summary>
        Private identifiantFacturationField As String
        
        Private idNatPSField As String
        
        Private nomField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdentifiantFacturation() As String
            Get
                Return Me.identifiantFacturationField
            End Get
            Set
                Me.identifiantFacturationField = value
                Me.RaisePropertyChanged("IdentifiantFacturation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property IdNatPS() As String
            Get
                Return Me.idNatPSField
            End Get
            Set
                Me.idNatPSField = value
                Me.RaisePropertyChanged("IdNatPS")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Nom() As String
            Get
                Return Me.nomField
            End Get
            Set
                Me.nomField = value
                Me.RaisePropertyChanged("Nom")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class ResumeFactureType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The setters store references, not copies, so a later change to an inner object such as
        ''' the ProfessionnelSanteType still shows up in the serialized request but raises
        ''' PropertyChanged only on that inner object, not here.
        ''' </summary>
        Private professionnelSanteField As ProfessionnelSanteType
        
        Private beneficiaireField As BeneficiaireType
        
        ''' <summary>
        ''' The property is written [Resume] because Resume is a VB keyword; the XML element name
        ''' and the PropertyChanged name are still plain Resume.
        ''' </summary>
        Private resumeField As ResumeType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ProfessionnelSante() As ProfessionnelSanteType
            Get
                Return Me.professionnelSanteField
            End Get
            Set
                Me.professionnelSanteField = value
                Me.RaisePropertyChanged("ProfessionnelSante")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Beneficiaire() As BeneficiaireType
            Get
                Return Me.beneficiaireField
            End Get
            Set
                Me.beneficiaireField = value
                Me.RaisePropertyChanged("Beneficiaire")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property [Resume]() As ResumeType
            Get
                Return Me.resumeField
            End Get
            Set
                Me.resumeField = value
                Me.RaisePropertyChanged("Resume")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class FactureType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NIRAssure is element 0; its cle attribute and text come from NIRType.
        ''' </summary>
        Private nIRAssureField As NIRType
        
        ''' <summary>
        ''' DonneeFSE and DonneeDRE are raw byte arrays that XmlSerializer writes as base64 text;
        ''' for example the bytes 1, 2, 3 become the element text AQID, and a Nothing array omits
        ''' the element.
        ''' </summary>
        Private donneeFSEField() As Byte
        
        ''' <summary>
        ''' The array is held by reference, so editing its bytes after assignment changes what gets
        ''' sent without raising PropertyChanged.
        ''' </summary>
        Private donneeDREField() As Byte
        
        ''' <summary>
        ''' Written as the type attribute on the Facture element rather than as a child element.
        ''' </summary>
        Private typeField As TypeFactureType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NIRAssure() As NIRType
            Get
                Return Me.nIRAssureField
            End Get
            Set
                Me.nIRAssureField = value
                Me.RaisePropertyChanged("NIRAssure")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Order:=1)>  _
        Public Property DonneeFSE() As Byte()
            Get
                Return Me.donneeFSEField
            End Get
            Set
                Me.donneeFSEField = value
                Me.RaisePropertyChanged("DonneeFSE")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Order:=2)>  _
        Public Property DonneeDRE() As Byte()
            Get
                Return Me.donneeDREField
            End Get
            Set
                Me.donneeDREField = value
                Me.RaisePropertyChanged("DonneeDRE")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property type() As TypeFactureType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                Me.RaisePropertyChanged("type")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class ContexteApCVReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Identifiant is the only member and is written as a child element of ContexteApCV.
        ''' </summary>
        Private identifiantField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Identifiant() As String
            Get
                Return Me.identifiantField
            End Get
            Set
                Me.identifiantField = value
                Me.RaisePropertyChanged("Identifiant")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class SignerVitaleReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Root of the request body: ContexteApCV, Facture and ResumeFacture are emitted in that
        ''' order, and any of them left Nothing is omitted.
        ''' </summary>
        Private contexteApCVField As ContexteApCVReqType
        
        Private factureField As FactureType
        
        Private resumeFactureField As ResumeFactureType
        
        ''' <summary>
        ''' Initialised to "1.0", so a new request sends version="1.0" unless the caller overwrites
        ''' it; when XML without the attribute is read back, this initial value stays.
        ''' </summary>
        Private versionField As String = "1.0"
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ContexteApCV() As ContexteApCVReqType
            Get
                Return Me.contexteApCVField
            End Get
            Set
                Me.contexteApCVField = value
                Me.RaisePropertyChanged("ContexteApCV")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Facture() As FactureType
            Get
                Return Me.factureField
            End Get
            Set
                Me.factureField = value
                Me.RaisePropertyChanged("Facture")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ResumeFacture() As ResumeFactureType
            Get
                Return Me.resumeFactureField
            End Get
            Set
                Me.resumeFactureField = value
                Me.RaisePropertyChanged("ResumeFacture")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                ' Setting Nothing removes the version attribute from the output instead of
                ' restoring "1.0".
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class signerVitaleRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0", Order:=0)>  _
        Public SignerVitaleReq As SignerVitaleReqType
        
        ''' <summary>
        ''' Leaves all headers and the body Nothing for the caller to fill. IsWrapped:=false on the
        ''' class places SignerVitaleReq directly in the SOAP body with no wrapper element, while
        ''' the other three fields travel as SOAP headers in their own namespaces.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' No argument is checked; whatever is passed, including Nothing, is what the message
        ''' carries.
        ''' </summary>
        Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal SignerVitaleReq As SignerVitaleReqType)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.SignerVitaleReq = SignerVitaleReq
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class signerVitaleResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0", Order:=0)>  _
        Public SignerVitaleRep As SignerVitaleRepType
        
        ''' <summary>
        ''' Mirrors the request but carries only the MessageID header and the SignerVitaleRep body;
        ''' WCF fills these fields when the reply is read.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns both parts as given, with no checks.
        ''' </summary>
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal SignerVitaleRep As SignerVitaleRepType)
            MyBase.New
            Me.MessageID = MessageID
            Me.SignerVitaleRep = SignerVitaleRep
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServiceSIGNClient
        Inherits System.ServiceModel.ClientBase(Of ServiceSIGN)
        Implements ServiceSIGN
        
        ''' <summary>
        ''' Uses the client endpoint from configuration; this form works only when exactly one
        ''' endpoint for the ServiceSIGN contract is configured.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint entry from configuration, which is needed when several
        ''' endpoints exist for the contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes binding and behaviours from the named configuration but sends to remoteAddress
        ''' instead of the configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, with the address already built as an EndpointAddress, which can
        ''' also carry identity and address headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all, since both the binding and the address are supplied in
        ''' code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function signerVitale(ByVal request As signerVitaleRequest) As signerVitaleResponse Implements ServiceSIGN.signerVitale
            ' Forwards the whole message to the channel proxy and blocks until the reply arrives;
            ' a SOAP fault or transport failure surfaces as an exception from this call.
            Return MyBase.Channel.signerVitale(request)
        End Function
        
        ''' <summary>
        ''' Takes the message parts separately. MessageID is ByRef: it carries the outgoing header
        ''' in and, after the call, holds the reply's MessageID header, so a caller passing id A
        ''' gets back whatever id the service put in its response.
        ''' </summary>
        Public Function signerVitale(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByRef MessageID As AttributedURIType, ByVal SignerVitaleReq As SignerVitaleReqType) As SignerVitaleRepType
            Dim inValue As signerVitaleRequest = New signerVitaleRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.SignerVitaleReq = SignerVitaleReq
            ' The cast to ServiceSIGN routes the call to the request-typed interface method above
            ' rather than back into this overload.
            Dim retVal As signerVitaleResponse = CType(Me,ServiceSIGN).signerVitale(inValue)
            ' Overwrites the caller's variable only after a reply arrives; if the call throws,
            ' MessageID keeps the value passed in.
            MessageID = retVal.MessageID
            ' Only the body is returned; the reply's header is available only through the ByRef
            ' MessageID.
            Return retVal.SignerVitaleRep
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function signerVitaleAsync(ByVal request As signerVitaleRequest) As System.Threading.Tasks.Task(Of signerVitaleResponse) Implements ServiceSIGN.signerVitaleAsync
            ' Returns the channel's task directly, without awaiting it here.
            Return MyBase.Channel.signerVitaleAsync(request)
        End Function
        
        ''' <summary>
        ''' MessageID is ByVal here and the task yields the whole signerVitaleResponse, so the
        ''' reply's MessageID is read from that result rather than written back to the caller.
        ''' </summary>
        Public Function signerVitaleAsync(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal SignerVitaleReq As SignerVitaleReqType) As System.Threading.Tasks.Task(Of signerVitaleResponse)
            Dim inValue As signerVitaleRequest = New signerVitaleRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.SignerVitaleReq = SignerVitaleReq
            ' Same cast as in the synchronous form, reaching the request-typed interface method.
            Return CType(Me,ServiceSIGN).signerVitaleAsync(inValue)
        End Function
    End Class
End Namespace
