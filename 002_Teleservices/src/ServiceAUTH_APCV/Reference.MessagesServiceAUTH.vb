Option Strict Off
Option Explicit On

Namespace ServiceAUTH_APCV
    
    ''' <summary>
    ''' Client contract with three operations, each offered as a blocking call and as a
    ''' Task-returning Async call that take the same request class and give the same response class.
    ''' ConfigurationName is the name an endpoint entry in the configuration file uses to find this
    ''' contract.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", ConfigurationName:="ServiceAUTH_APCV.ServiceAUTH")>  _
    Public Interface ServiceAUTH
        
        ''' <summary>
        ''' Action is empty and ReplyAction is '*', so every request is sent with an empty SOAP
        ''' action and any reply action is accepted. XmlSerializerFormat makes WCF use XmlSerializer
        ''' for the message classes, and SupportFaults lets SOAP fault messages be read with it too.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function authentifierUtilisateurProximite(ByVal request As authentifierUtilisateurProximiteRequest) As authentifierUtilisateurProximiteResponse
        
        ''' <summary>
        ''' Returns at once with a Task that completes when the response arrives; awaiting it yields
        ''' the same response class as the blocking call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function authentifierUtilisateurProximiteAsync(ByVal request As authentifierUtilisateurProximiteRequest) As System.Threading.Tasks.Task(Of authentifierUtilisateurProximiteResponse)
        
        ''' <summary>
        ''' Same attributes as the authentication call; the request carries the same three headers,
        ''' and its body holds only a version attribute.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function restituerContexteApCV(ByVal request As restituerContexteApCVRequest) As restituerContexteApCVResponse
        
        ''' <summary>
        ''' Task-based form of restituerContexteApCV, with the same request and response classes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function restituerContexteApCVAsync(ByVal request As restituerContexteApCVRequest) As System.Threading.Tasks.Task(Of restituerContexteApCVResponse)
        
        ''' <summary>
        ''' Its request carries the same three headers as the other two operations; only the body
        ''' type differs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function detruireContexteApCV(ByVal request As detruireContexteApCVRequest) As detruireContexteApCVResponse
        
        ''' <summary>
        ''' Task-based form of detruireContexteApCV.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function detruireContexteApCVAsync(ByVal request As detruireContexteApCVRequest) As System.Threading.Tasks.Task(Of detruireContexteApCVResponse)
        
    End Interface
    
    ''' <summary>
    ''' Request message for authentication: three SOAP headers, in the WS-Security, context and
    ''' WS-Addressing namespaces, plus one body part. IsWrapped is False, so the body part goes
    ''' directly into the SOAP body with no operation wrapper element around it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class authentifierUtilisateurProximiteRequest
        
        ''' <summary>
        ''' The header content is raw XML held by SecurityHeaderType, so the caller builds the
        ''' elements that go inside it before sending.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        ''' <summary>
        ''' The ContexteLPS object travels as a SOAP header in its own namespace, with the elements
        ''' and attributes defined by that class.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        ''' <summary>
        ''' WS-Addressing MessageID header; its text content is the Value of AttributedURIType.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' The only body part; with IsWrapped False it appears as an element named after this
        ''' field, in the namespace given here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public AuthentifierUtilisateurProximiteReq As AuthentifierUtilisateurProximiteReqType
        
        ''' <summary>
        ''' Lets a caller create the message empty and then set the four public fields one by one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the three headers and then the body into the public fields; the objects passed in
        ''' are stored as they are.
        ''' </summary>
        Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal AuthentifierUtilisateurProximiteReq As AuthentifierUtilisateurProximiteReqType)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.AuthentifierUtilisateurProximiteReq = AuthentifierUtilisateurProximiteReq
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for authentication: the reply is read into a MessageID header and one body
    ''' part; no other reply header is kept in this class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class authentifierUtilisateurProximiteResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' The body of the reply, carrying the status code, context, profile and the attributes of
        ''' AuthentifierUtilisateurProximiteRepType.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public AuthentifierUtilisateurProximiteRep As AuthentifierUtilisateurProximiteRepType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets both fields from the arguments; the parameterless form above lets the serializer
        ''' create the object before filling it.
        ''' </summary>
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal AuthentifierUtilisateurProximiteRep As AuthentifierUtilisateurProximiteRepType)
            MyBase.New
            Me.MessageID = MessageID
            Me.AuthentifierUtilisateurProximiteRep = AuthentifierUtilisateurProximiteRep
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for restituerContexteApCV: the same three headers as the authentication
    ''' request, with a different body type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class restituerContexteApCVRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' Its body type holds only a version attribute, so with the default value the SOAP body
        ''' contains one empty RestituerContexteApCVReq element carrying version="1.0".
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public RestituerContexteApCVReq As RestituerContexteApCVReqType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same order as the other request constructors: three headers first, then the body part.
        ''' </summary>
        Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal RestituerContexteApCVReq As RestituerContexteApCVReqType)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.RestituerContexteApCVReq = RestituerContexteApCVReq
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for restituerContexteApCV: a MessageID header and the body part.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class restituerContexteApCVResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public RestituerContexteApCVRep As RestituerContexteApCVRepType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal RestituerContexteApCVRep As RestituerContexteApCVRepType)
            MyBase.New
            Me.MessageID = MessageID
            Me.RestituerContexteApCVRep = RestituerContexteApCVRep
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for detruireContexteApCV, built like the other two requests.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class detruireContexteApCVRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' The body type for this request is not defined in this file.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public DetruireContexteApCVReq As DetruireContexteApCVReqType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the three headers and the body part in the public fields, as in the other request
        ''' constructors.
        ''' </summary>
        Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal DetruireContexteApCVReq As DetruireContexteApCVReqType)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.DetruireContexteApCVReq = DetruireContexteApCVReq
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for detruireContexteApCV: a MessageID header and the body part.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class detruireContexteApCVResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public DetruireContexteApCVRep As DetruireContexteApCVRepType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal DetruireContexteApCVRep As DetruireContexteApCVRepType)
            MyBase.New
            Me.MessageID = MessageID
            Me.DetruireContexteApCVRep = DetruireContexteApCVRep
        End Sub
    End Class
    
    ''' <summary>
    ''' Body of the authentication request: a ProfessionnelSante element, then a Donnees string
    ''' element, then a version attribute on the body element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class AuthentifierUtilisateurProximiteReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private professionnelSanteField As ProfessionnelSanteType
        
        ''' <summary>
        ''' Donnees is written as element text; XmlSerializer escapes markup characters, so a value
        ''' holding '&lt;' goes out as '&amp;lt;' and reads back unchanged.
        ''' </summary>
        Private donneesField As String
        
        ''' <summary>
        ''' Starts as '1.0', so the attribute is written as version="1.0" unless the caller changes
        ''' it; setting it to Nothing drops the attribute.
        ''' </summary>
        Private versionField As String = "1.0"
        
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Donnees() As String
            Get
                Return Me.donneesField
            End Get
            Set
                Me.donneesField = value
                Me.RaisePropertyChanged("Donnees")
            End Set
        End Property
        
        ''' <summary>
        ''' The attribute name follows the lower-case property name as written, so renaming the
        ''' property changes the name on the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Body of the authentication reply: a status code, a context and a profile as elements, then
    ''' version, horodatage and ID as attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class AuthentifierUtilisateurProximiteRepType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' An enum field: when the reply has no CodeStatut element it keeps its default, Item0,
        ''' which is the member for '0', so a missing status cannot be told apart from '0'.
        ''' </summary>
        Private codeStatutField As CodeStatutAuthentifierUtilisateurApCVType
        
        Private contexteApCVField As ContexteApCVRepType
        
        Private profilApCVField As ProfilApCVType
        
        ''' <summary>
        ''' Starts as '1.0'; when the reply carries a version attribute its value replaces this one,
        ''' and when it does not, '1.0' remains.
        ''' </summary>
        Private versionField As String = "1.0"
        
        ''' <summary>
        ''' A Date value type: when the reply has no horodatage attribute the field stays
        ''' Date.MinValue, and when this object is serialized the attribute is always written.
        ''' </summary>
        Private horodatageField As Date
        
        Private iDField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CodeStatut() As CodeStatutAuthentifierUtilisateurApCVType
            Get
                Return Me.codeStatutField
            End Get
            Set
                Me.codeStatutField = value
                Me.RaisePropertyChanged("CodeStatut")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ContexteApCV() As ContexteApCVRepType
            Get
                Return Me.contexteApCVField
            End Get
            Set
                Me.contexteApCVField = value
                Me.RaisePropertyChanged("ContexteApCV")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ProfilApCV() As ProfilApCVType
            Get
                Return Me.profilApCVField
            End Get
            Set
                Me.profilApCVField = value
                Me.RaisePropertyChanged("ProfilApCV")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property horodatage() As Date
            Get
                Return Me.horodatageField
            End Get
            Set
                Me.horodatageField = value
                Me.RaisePropertyChanged("horodatage")
            End Set
        End Property
        
        ''' <summary>
        ''' Typed xs:ID, so the value has to be an XML name, for instance starting with a letter or
        ''' '_' and containing no spaces.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
        Public Property ID() As String
            Get
                Return Me.iDField
            End Get
            Set
                Me.iDField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Identifies the professional in the authentication request with two string elements,
    ''' IdentifiantFacturation then CodeSpecialiteAMO.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class ProfessionnelSanteType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Kept as text, so leading zeros and letters in the identifier survive unchanged.
        ''' </summary>
        Private identifiantFacturationField As String
        
        Private codeSpecialiteAMOField As String
        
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CodeSpecialiteAMO() As String
            Get
                Return Me.codeSpecialiteAMOField
            End Get
            Set
                Me.codeSpecialiteAMOField = value
                Me.RaisePropertyChanged("CodeSpecialiteAMO")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Body of restituerContexteApCV: only a version attribute, so everything else the call needs
    ''' travels in the three SOAP headers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class RestituerContexteApCVReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private versionField As String = "1.0"
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Two elements in order: IdentitePatient, then CarteVitaleIndividu.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class IndividuType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identitePatientField As IdentitePatientType
        
        Private carteVitaleIndividuField As CarteVitaleIndividuType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdentitePatient() As IdentitePatientType
            Get
                Return Me.identitePatientField
            End Get
            Set
                Me.identitePatientField = value
                Me.RaisePropertyChanged("IdentitePatient")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CarteVitaleIndividu() As CarteVitaleIndividuType
            Get
                Return Me.carteVitaleIndividuField
            End Get
            Set
                Me.carteVitaleIndividuField = value
                Me.RaisePropertyChanged("CarteVitaleIndividu")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Members are written as their own names; reading text that matches none of them makes
    ''' XmlSerializer throw.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Enum TypeCarteType
        
        R
        
        T
        
        D
        
    End Enum
    
    ''' <summary>
    ''' XmlEnum maps each member to a digit: Item2 is written as '2' and '2' reads back as Item2,
    ''' while any other text makes reading throw.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Enum CodeStatutAuthentifierUtilisateurApCVType
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
        <System.Xml.Serialization.XmlEnumAttribute("3")>  _
        Item3
        
    End Enum
    
    ''' <summary>
    ''' Only '0' and '1' are accepted here; any other status text makes reading fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Enum CodeStatutRestituerContexteApCVType
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
    End Enum
    
    ''' <summary>
    ''' Same mapping as the previous status type: '0' and '1' only.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Enum CodeStatutDetruireContexteApCVType
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
    End Enum
    
    ''' <summary>
    ''' Holds the security header content as raw XML: child elements go into Any and attributes into
    ''' AnyAttr, so nothing inside is typed or checked here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
    Public Class SecurityHeaderType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Elements are written in the array's order, and all child elements read from the header
        ''' land here.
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
        ''' Collects attributes that no other member maps; since this class maps none, every
        ''' attribute of the header ends up in this array.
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
    ''' Text content plus any extra attributes; for a MessageID header, Value is the text between
    ''' the tags and AnyAttr keeps attributes such as mustUnderstand flags set on the header.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
    Public Class AttributedURIType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Private valueField As String
        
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
        
        ''' <summary>
        ''' Typed anyURI, but the string is written as given.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute(DataType:="anyURI")>  _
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
    ''' A text value with an R attribute: in LOGICIEL.IDAM, a Value of 'abc' with R of 'x' is
    ''' written as an IDAM element whose R attribute is 'x' and whose text is 'abc'.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class IdentiteStringRef
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private rField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' Written as an attribute named R; Nothing leaves it out.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property R() As String
            Get
                Return Me.rField
            End Get
            Set
                Me.rField = value
                Me.RaisePropertyChanged("R")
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
    ''' Four elements in order: IDAM, Version, Instance, Nom. Here Version is an element, unlike the
    ''' Version attribute of ContexteLPS.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class LOGICIEL
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' An IdentiteStringRef, so IDAM carries both a text value and an R attribute.
        ''' </summary>
        Private iDAMField As IdentiteStringRef
        
        Private versionField As String
        
        Private instanceField As String
        
        Private nomField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IDAM() As IdentiteStringRef
            Get
                Return Me.iDAMField
            End Get
            Set
                Me.iDAMField = value
                Me.RaisePropertyChanged("IDAM")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Instance() As String
            Get
                Return Me.instanceField
            End Get
            Set
                Me.instanceField = value
                Me.RaisePropertyChanged("Instance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Header content in its own namespace: Id, Temps, Emetteur and LPS as elements in Order 0 to
    ''' 3, with Nature and Version as attributes of the header element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class ContexteLPS
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private idField As String
        
        ''' <summary>
        ''' Date is a value type, so Temps is always written; without a DataType it uses dateTime
        ''' form, where a value of Kind Local carries the local offset, one of Kind Utc a trailing
        ''' Z, and an Unspecified one no zone.
        ''' </summary>
        Private tempsField As Date
        
        Private emetteurField As String
        
        Private lPSField As LOGICIEL
        
        Private natureField As String
        
        Private versionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Temps() As Date
            Get
                Return Me.tempsField
            End Get
            Set
                Me.tempsField = value
                Me.RaisePropertyChanged("Temps")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Emetteur() As String
            Get
                Return Me.emetteurField
            End Get
            Set
                Me.emetteurField = value
                Me.RaisePropertyChanged("Emetteur")
            End Set
        End Property
        
        ''' <summary>
        ''' The LOGICIEL object appears as an element named LPS, after the property; Nothing leaves
        ''' it out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property LPS() As LOGICIEL
            Get
                Return Me.lPSField
            End Get
            Set
                Me.lPSField = value
                Me.RaisePropertyChanged("LPS")
            End Set
        End Property
        
        ''' <summary>
        ''' Nature and Version are attributes, each written only when not Nothing; neither has a
        ''' default here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Nature() As String
            Get
                Return Me.natureField
            End Get
            Set
                Me.natureField = value
                Me.RaisePropertyChanged("Nature")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' As in every class of this file, the event carries the property name passed in, so a
        ''' listener can tell which member changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
