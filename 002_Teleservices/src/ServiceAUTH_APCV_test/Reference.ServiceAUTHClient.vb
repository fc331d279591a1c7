' Carries the request and reply bodies of a remote authentication service and a WCF client that
' sends them. The request class holds a professional's identity plus a Donnees string, and the
' reply class holds a status, a context, a profile and version, timestamp and ID attributes; every
' property setter raises PropertyChanged. ServiceAUTHClient exposes three operations, each in four
' forms: a wrapper-level call passed straight to the channel, a flattened overload that packs
' header values and the body into a wrapper, and async versions of both. Each flattened form
' routes through the wrapper-level call. The synchronous ones then copy the reply's MessageID back
' into the caller's variable and return only the reply body.
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace ServiceAUTH_APCV_test
    
    ''' <summary>
    ''' Reply body of the authentication operation: CodeStatut, ContexteApCV and ProfilApCV are
    ''' written as child elements in that order, and version, horodatage and ID are written as
    ''' attributes of the same element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class AuthentifierUtilisateurProximiteRepType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeStatutField As CodeStatutAuthentifierUtilisateurApCVType
        
        Private contexteApCVField As ContexteApCVRepType
        
        Private profilApCVField As ProfilApCVType
        
        Private versionField As String
        
        ''' <summary>
        ''' Date is a value type and has no matching Specified flag, so an unset timestamp still
        ''' holds Date.MinValue and is still written out as an attribute.
        ''' </summary>
        Private horodatageField As Date
        
        Private idField As String
        
        Public Sub New()
            MyBase.New
            ' A new reply starts at "1.0". During deserialization the constructor runs before
            ' attributes are read, so a reply lacking the version attribute keeps "1.0" rather
            ' than Nothing.
            Me.versionField = "1.0"
        End Sub
        
        ''' <summary>
        ''' XmlSerializer requires that either every element member of a class carries Order or none
        ''' does, so a new element property added here needs an Order value too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CodeStatut() As CodeStatutAuthentifierUtilisateurApCVType
            Get
                Return Me.codeStatutField
            End Get
            Set
                ' The value is stored before notifying, so handlers that read CodeStatut see the
                ' new value. The event fires on every assignment, including unchanged values and
                ' assignments made while deserializing.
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
        
        ''' <summary>
        ''' The lowercase name is the attribute name written to XML; renaming the property changes
        ''' the wire format unless an AttributeName is given.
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
        ''' DataType "ID" declares the attribute as an XML Schema ID, whose values must be valid XML
        ''' names that are unique within one document.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
        Public Property ID() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        ''' <summary>
        ''' Shared by all setters of this class; with no handler attached, RaiseEvent does nothing,
        ''' so no null check is needed before raising.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that a derived class can raise notifications for its own properties using
        ''' the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Identifies the professional in a request by billing identifier and specialty code, both kept
    ''' as plain strings with no format check, serialized in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class ProfessionnelSanteType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identifiantFacturationField As String
        
        Private codeSpecialiteAMOField As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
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
    ''' Request body of the authentication operation: ProfessionnelSante then Donnees as elements,
    ''' plus a version attribute.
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
        ''' Held and sent as an opaque string; no encoding or content check is applied before it
        ''' goes on the wire.
        ''' </summary>
        Private donneesField As String
        
        Private versionField As String
        
        Public Sub New()
            MyBase.New
            ' A new request carries version "1.0" unless the caller overwrites it.
            Me.versionField = "1.0"
        End Sub
        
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
    ''' ClientBase owns the channel and its lifetime. The class also implements the ServiceAUTH
    ''' contract itself, which lets each flattened overload call the wrapper-level method through an
    ''' interface cast.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServiceAUTHClient
        Inherits System.ServiceModel.ClientBase(Of Teleservices.ServiceAUTH_APCV_test.ServiceAUTH)
        Implements Teleservices.ServiceAUTH_APCV_test.ServiceAUTH
        
        ''' <summary>
        ''' Takes the endpoint for the ServiceAUTH contract from the application configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint entry from configuration when several are defined for the
        ''' contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding from the named configuration entry but sends to the given address
        ''' string instead of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code, with no configuration entry needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Passes the already built wrapper to the channel unchanged; the Advanced browsable state
        ''' hides this form from default IntelliSense lists.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function authentifierUtilisateurProximite(ByVal request As Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteRequest) As Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteResponse Implements Teleservices.ServiceAUTH_APCV_test.ServiceAUTH.authentifierUtilisateurProximite
            Return MyBase.Channel.authentifierUtilisateurProximite(request)
        End Function
        
        ''' <summary>
        ''' Flattened form: the caller passes the header values and the body separately, and
        ''' MessageID is ByRef so the reply's MessageID can be handed back.
        ''' </summary>
        Public Function authentifierUtilisateurProximite( _
                    ByVal Security As Teleservices.ServiceAUTH_APCV_test.SecurityHeaderType,  _
                    ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV_test.ContexteLPS,  _
                    ByRef MessageID As Teleservices.ServiceAUTH_APCV_test.AttributedURIType,  _
                    ByVal AuthentifierUtilisateurProximiteReq As Teleservices.ServiceAUTH_APCV_test.AuthentifierUtilisateurProximiteReqType) As Teleservices.ServiceAUTH_APCV_test.AuthentifierUtilisateurProximiteRepType
            ' All header values and the body go into one wrapper, because the channel only accepts
            ' the wrapper type.
            Dim inValue As Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteRequest = New Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.AuthentifierUtilisateurProximiteReq = AuthentifierUtilisateurProximiteReq
            ' The cast selects the interface method, so the call lands on the wrapper-level
            ' overload above, and both forms share a single channel call.
            Dim retVal As Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteResponse = CType(Me,Teleservices.ServiceAUTH_APCV_test.ServiceAUTH).authentifierUtilisateurProximite(inValue)
            ' The caller's MessageID variable is replaced by whatever the reply holds. If the
            ' caller passed one value and the reply carries another, the caller sees the reply's
            ' value; if the reply carries none, the variable becomes Nothing.
            MessageID = retVal.MessageID
            ' Only the reply body is returned; any other header data in the response wrapper is
            ' dropped here.
            Return retVal.AuthentifierUtilisateurProximiteRep
        End Function
        
        ''' <summary>
        ''' Returns the channel's task directly; the request is sent without waiting for the reply.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function authentifierUtilisateurProximiteAsync(ByVal request As Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteRequest) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteResponse) Implements Teleservices.ServiceAUTH_APCV_test.ServiceAUTH.authentifierUtilisateurProximiteAsync
            Return MyBase.Channel.authentifierUtilisateurProximiteAsync(request)
        End Function
        
        ''' <summary>
        ''' MessageID is ByVal here because an asynchronous call cannot write back to a ByRef
        ''' argument. The reply's MessageID remains on the returned response instead.
        ''' </summary>
        Public Function authentifierUtilisateurProximiteAsync( _
                    ByVal Security As Teleservices.ServiceAUTH_APCV_test.SecurityHeaderType,  _
                    ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV_test.ContexteLPS,  _
                    ByVal MessageID As Teleservices.ServiceAUTH_APCV_test.AttributedURIType,  _
                    ByVal AuthentifierUtilisateurProximiteReq As Teleservices.ServiceAUTH_APCV_test.AuthentifierUtilisateurProximiteReqType) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteResponse)
            Dim inValue As Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteRequest = New Teleservices.ServiceAUTH_APCV_test.authentifierUtilisateurProximiteRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.AuthentifierUtilisateurProximiteReq = AuthentifierUtilisateurProximiteReq
            ' The whole response task is returned, so the caller reads MessageID and the body from
            ' the awaited response.
            Return CType(Me,Teleservices.ServiceAUTH_APCV_test.ServiceAUTH).authentifierUtilisateurProximiteAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper-level call for the context retrieval operation, passed to the channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function restituerContexteApCV(ByVal request As Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVRequest) As Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVResponse Implements Teleservices.ServiceAUTH_APCV_test.ServiceAUTH.restituerContexteApCV
            Return MyBase.Channel.restituerContexteApCV(request)
        End Function
        
        ''' <summary>
        ''' Same packing and MessageID round trip as the authentication overload, using the
        ''' retrieval request body.
        ''' </summary>
        Public Function restituerContexteApCV( _
                    ByVal Security As Teleservices.ServiceAUTH_APCV_test.SecurityHeaderType,  _
                    ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV_test.ContexteLPS,  _
                    ByRef MessageID As Teleservices.ServiceAUTH_APCV_test.AttributedURIType,  _
                    ByVal RestituerContexteApCVReq As Teleservices.ServiceAUTH_APCV_test.RestituerContexteApCVReqType) As Teleservices.ServiceAUTH_APCV_test.RestituerContexteApCVRepType
            Dim inValue As Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVRequest = New Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.RestituerContexteApCVReq = RestituerContexteApCVReq
            ' Routed through the interface so the wrapper-level method above does the channel
            ' call.
            Dim retVal As Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVResponse = CType(Me,Teleservices.ServiceAUTH_APCV_test.ServiceAUTH).restituerContexteApCV(inValue)
            ' Overwrites the caller's MessageID with the reply's value, which may be Nothing.
            MessageID = retVal.MessageID
            Return retVal.RestituerContexteApCVRep
        End Function
        
        ''' <summary>
        ''' Asynchronous wrapper-level retrieval; the task comes straight from the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function restituerContexteApCVAsync(ByVal request As Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVRequest) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVResponse) Implements Teleservices.ServiceAUTH_APCV_test.ServiceAUTH.restituerContexteApCVAsync
            Return MyBase.Channel.restituerContexteApCVAsync(request)
        End Function
        
        ''' <summary>
        ''' MessageID goes out only; read it from the awaited response.
        ''' </summary>
        Public Function restituerContexteApCVAsync( _
                    ByVal Security As Teleservices.ServiceAUTH_APCV_test.SecurityHeaderType,  _
                    ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV_test.ContexteLPS,  _
                    ByVal MessageID As Teleservices.ServiceAUTH_APCV_test.AttributedURIType,  _
                    ByVal RestituerContexteApCVReq As Teleservices.ServiceAUTH_APCV_test.RestituerContexteApCVReqType) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVResponse)
            Dim inValue As Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVRequest = New Teleservices.ServiceAUTH_APCV_test.restituerContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.RestituerContexteApCVReq = RestituerContexteApCVReq
            ' Returns the full response task without unwrapping the body.
            Return CType(Me,Teleservices.ServiceAUTH_APCV_test.ServiceAUTH).restituerContexteApCVAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Wrapper-level call for the context destruction operation, passed to the channel
        ''' unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function detruireContexteApCV(ByVal request As Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVRequest) As Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVResponse Implements Teleservices.ServiceAUTH_APCV_test.ServiceAUTH.detruireContexteApCV
            Return MyBase.Channel.detruireContexteApCV(request)
        End Function
        
        ''' <summary>
        ''' Flattened destruction call; MessageID is ByRef and receives the reply's value after the
        ''' call returns.
        ''' </summary>
        Public Function detruireContexteApCV( _
                    ByVal Security As Teleservices.ServiceAUTH_APCV_test.SecurityHeaderType,  _
                    ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV_test.ContexteLPS,  _
                    ByRef MessageID As Teleservices.ServiceAUTH_APCV_test.AttributedURIType,  _
                    ByVal DetruireContexteApCVReq As Teleservices.ServiceAUTH_APCV_test.DetruireContexteApCVReqType) As Teleservices.ServiceAUTH_APCV_test.DetruireContexteApCVRepType
            Dim inValue As Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVRequest = New Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.DetruireContexteApCVReq = DetruireContexteApCVReq
            ' The interface cast sends this through the wrapper-level destruction method above.
            Dim retVal As Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVResponse = CType(Me,Teleservices.ServiceAUTH_APCV_test.ServiceAUTH).detruireContexteApCV(inValue)
            ' The caller's MessageID is replaced by the reply's MessageID, which may be Nothing.
            MessageID = retVal.MessageID
            Return retVal.DetruireContexteApCVRep
        End Function
        
        ''' <summary>
        ''' Asynchronous wrapper-level destruction; the channel's task is returned as-is.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function detruireContexteApCVAsync(ByVal request As Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVRequest) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVResponse) Implements Teleservices.ServiceAUTH_APCV_test.ServiceAUTH.detruireContexteApCVAsync
            Return MyBase.Channel.detruireContexteApCVAsync(request)
        End Function
        
        ''' <summary>
        ''' MessageID is ByVal because the reply is read later from the awaited response.
        ''' </summary>
        Public Function detruireContexteApCVAsync( _
                    ByVal Security As Teleservices.ServiceAUTH_APCV_test.SecurityHeaderType,  _
                    ByVal ContexteLPS As Teleservices.ServiceAUTH_APCV_test.ContexteLPS,  _
                    ByVal MessageID As Teleservices.ServiceAUTH_APCV_test.AttributedURIType,  _
                    ByVal DetruireContexteApCVReq As Teleservices.ServiceAUTH_APCV_test.DetruireContexteApCVReqType) As System.Threading.Tasks.Task(Of Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVResponse)
            Dim inValue As Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVRequest = New Teleservices.ServiceAUTH_APCV_test.detruireContexteApCVRequest()
            inValue.Security = Security
            inValue.ContexteLPS = ContexteLPS
            inValue.MessageID = MessageID
            inValue.DetruireContexteApCVReq = DetruireContexteApCVReq
            ' The body is not unwrapped; callers read DetruireContexteApCVRep from the awaited
            ' response.
            Return CType(Me,Teleservices.ServiceAUTH_APCV_test.ServiceAUTH).detruireContexteApCVAsync(inValue)
        End Function
    End Class
End Namespace
