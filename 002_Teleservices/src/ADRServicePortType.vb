Option Strict Off
Option Explicit On

''' <summary>
''' Service contract that ClientBase turns into a channel. ConfigurationName is the contract name
''' that an endpoint in the application configuration must carry for the config-based constructors
''' of ADRServicePortTypeClient to find it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute([Namespace]:="urn:service.web.WD.cnamts.fr", ConfigurationName:="ADRServicePortType")>  _
Public Interface ADRServicePortType
    
    ''' <summary>
    ''' XmlSerializerFormat makes WCF serialize the message classes below with XmlSerializer, so
    ''' their Xml attributes (element order, namespaces, any-element capture) define the wire
    ''' format. SupportFaults lets SOAP faults be read with that serializer, and ReplyAction "*"
    ''' accepts a reply whatever its action header.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:adr:1.1.0:acquerirLesDroits", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function acquerirLesDroits(ByVal request As acquerirLesDroitsRequest) As acquerirLesDroitsResponse
    
    ''' <summary>
    ''' Uses the same Action as the synchronous method, so both calls send the same SOAP action and
    ''' the same message classes; only the calling style differs.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:adr:1.1.0:acquerirLesDroits", ReplyAction:="*")>  _
    Function acquerirLesDroitsAsync(ByVal request As acquerirLesDroitsRequest) As System.Threading.Tasks.Task(Of acquerirLesDroitsResponse)
    
End Interface

''' <summary>
''' Thin proxy: ClientBase builds and owns the channel from the endpoint chosen by the constructor,
''' and each operation only forwards its request to that channel. Close or dispose the client after
''' use so the channel is released.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class ADRServicePortTypeClient
    Inherits System.ServiceModel.ClientBase(Of ADRServicePortType)
    Implements ADRServicePortType
    
    ''' <summary>
    ''' Uses the endpoint in the application configuration whose contract is ADRServicePortType; WCF
    ''' raises an error if none, or more than one, is configured.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Picks the configured endpoint by its name, which is needed when several endpoints share this
    ''' contract.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Uses the same named configuration, but replaces its address with remoteAddress, so one
    ''' configured binding can target different servers.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Same as the string overload, but the EndpointAddress can also carry an identity and address
    ''' headers.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration file because the binding and address are given in code. Every binding
    ''' setting, such as security, timeouts and message size, must therefore be set on the Binding
    ''' before the first call.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Channel is created on first access. A service error comes back as an exception from this
    ''' call rather than as a response object.
    ''' </summary>
    Public Function acquerirLesDroits(ByVal request As acquerirLesDroitsRequest) As acquerirLesDroitsResponse Implements ADRServicePortType.acquerirLesDroits
        Return MyBase.Channel.acquerirLesDroits(request)
    End Function
    
    ''' <summary>
    ''' Returns at once, and network or fault errors surface only when the Task is awaited. Do not
    ''' close the client before the Task completes.
    ''' </summary>
    Public Function acquerirLesDroitsAsync(ByVal request As acquerirLesDroitsRequest) As System.Threading.Tasks.Task(Of acquerirLesDroitsResponse) Implements ADRServicePortType.acquerirLesDroitsAsync
        Return MyBase.Channel.acquerirLesDroitsAsync(request)
    End Function
    
End Class

''' <summary>
''' Unwrapped message contract: the four header fields go out as separate SOAP headers in their own
''' namespaces. Requete is written directly as the body content, with no operation wrapper element
''' around it.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class acquerirLesDroitsRequest
    
    ''' <summary>
    ''' WS-Security header written from the object the caller assigns, so any credentials or tokens
    ''' must be placed in it before the call.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
    Public Security As SecurityHeaderType
    
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public ContexteLPS As ContexteLPS
    
    ''' <summary>
    ''' WS-Addressing message identifier, sent as an explicit header that the caller sets; nothing
    ''' here computes it.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
    Public MessageID As AttributedURIType
    
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
    Public ContexteBAM As ContexteBAM
    
    ''' <summary>
    ''' Only body part, hence Order 0. Its element has the Requete_SE_REQ_ADR type in the request
    ''' namespace.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:ir:se_req_adr", Order:=0)>  _
    Public Requete As Requete_SE_REQ_ADR
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Fills all five message parts in one step. The parameterless constructor leaves every part
    ''' Nothing, to be set field by field.
    ''' </summary>
    Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal ContexteBAM As ContexteBAM, ByVal Requete As Requete_SE_REQ_ADR)
        MyBase.New
        Me.Security = Security
        Me.ContexteLPS = ContexteLPS
        Me.MessageID = MessageID
        Me.ContexteBAM = ContexteBAM
        Me.Requete = Requete
    End Sub
End Class

''' <summary>
''' Unwrapped reply: one WS-Addressing MessageID header and a single body part, read back into these
''' two public fields.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class acquerirLesDroitsResponse
    
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
    Public MessageID As AttributedURIType
    
    ''' <summary>
    ''' The body is mapped onto Reponse_SE_INFO_ADR, which keeps its content as raw XML nodes, so
    ''' callers read results from Reponse.Any.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:ir:se_info_adr", Order:=0)>  _
    Public Reponse As Reponse_SE_INFO_ADR
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal MessageID As AttributedURIType, ByVal Reponse As Reponse_SE_INFO_ADR)
        MyBase.New
        Me.MessageID = MessageID
        Me.Reponse = Reponse
    End Sub
End Class

''' <summary>
''' Root of the request body. Like every data class in this file, each setter stores the value and
''' then raises PropertyChanged with the property name, even when the value is unchanged. The Order
''' values fix the element sequence that XmlSerializer writes and expects.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_req_adr")>  _
Public Class Requete_SE_REQ_ADR
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Sent as plain text: no date format is checked or converted here, so the caller supplies the
    ''' value already formatted.
    ''' </summary>
    Private datedeReferenceField As String
    
    Private beneficiaireDeSoinsField As BeneficiaireDeSoins_SE_REQ_ADR
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property DatedeReference() As String
        Get
            Return Me.datedeReferenceField
        End Get
        Set
            Me.datedeReferenceField = value
            Me.RaisePropertyChanged("DatedeReference")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property BeneficiaireDeSoins() As BeneficiaireDeSoins_SE_REQ_ADR
        Get
            Return Me.beneficiaireDeSoinsField
        End Get
        Set
            Me.beneficiaireDeSoinsField = value
            Me.RaisePropertyChanged("BeneficiaireDeSoins")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so setting properties on a request
    ''' built only for sending has no side effects.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Patient block of the request, serialized in the order NIRcertifie, DatedeNaissance,
''' SituationAdministrativeAMO, Assure. A property left Nothing is omitted from the XML, since none
''' of these elements is marked nullable.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_req_adr")>  _
Public Class BeneficiaireDeSoins_SE_REQ_ADR
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private nIRcertifieField As Matricule_SE_REQ_ADR
    
    Private datedeNaissanceField As String
    
    Private situationAdministrativeAMOField As SituationAdministrativeAMO_SE_REQ_ADR
    
    Private assureField As Assure_SE_REQ_ADR
    
    ''' <summary>
    ''' Uses the same Matricule_SE_REQ_ADR type as Assure.NIRassure, so both identifiers are sent as
    ''' a Num element followed by a Cle element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property NIRcertifie() As Matricule_SE_REQ_ADR
        Get
            Return Me.nIRcertifieField
        End Get
        Set
            Me.nIRcertifieField = value
            Me.RaisePropertyChanged("NIRcertifie")
        End Set
    End Property
    
    ''' <summary>
    ''' Like DatedeReference, this is free text with no format check.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property DatedeNaissance() As String
        Get
            Return Me.datedeNaissanceField
        End Get
        Set
            Me.datedeNaissanceField = value
            Me.RaisePropertyChanged("DatedeNaissance")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property SituationAdministrativeAMO() As SituationAdministrativeAMO_SE_REQ_ADR
        Get
            Return Me.situationAdministrativeAMOField
        End Get
        Set
            Me.situationAdministrativeAMOField = value
            Me.RaisePropertyChanged("SituationAdministrativeAMO")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
    Public Property Assure() As Assure_SE_REQ_ADR
        Get
            Return Me.assureField
        End Get
        Set
            Me.assureField = value
            Me.RaisePropertyChanged("Assure")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Wraps a single element, RangdeNaissance, kept as a string so its text, leading zeros included,
''' is sent unchanged.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_req_adr")>  _
Public Class SituationAdministrativeAMO_SE_REQ_ADR
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private rangdeNaissanceField As String
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property RangdeNaissance() As String
        Get
            Return Me.rangdeNaissanceField
        End Get
        Set
            Me.rangdeNaissanceField = value
            Me.RaisePropertyChanged("RangdeNaissance")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Holds only the NIRassure identifier. When Assure itself is Nothing, the whole element is left
''' out of the request.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_req_adr")>  _
Public Class Assure_SE_REQ_ADR
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private nIRassureField As Matricule_SE_REQ_ADR
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property NIRassure() As Matricule_SE_REQ_ADR
        Get
            Return Me.nIRassureField
        End Get
        Set
            Me.nIRassureField = value
            Me.RaisePropertyChanged("NIRassure")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Two strings, Num then Cle, written in that order; neither value is validated or combined here.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_req_adr")>  _
Public Class Matricule_SE_REQ_ADR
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
''' Generic holder for the reply body. XmlAnyElement collects every child element, whatever its name
''' or namespace, into Any, and XmlAnyAttribute collects the attributes into AnyAttr. The reply
''' schema is therefore not checked at deserialization, and callers must walk the XmlElement nodes
''' themselves.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_info_adr")>  _
Public Class Reponse_SE_INFO_ADR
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
