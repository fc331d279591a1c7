Option Strict Off
Option Explicit On

Namespace ServiceHR
    
    ''' <summary>
    ''' Contract that the client channel is built from. ConfigurationName is the contract name an
    ''' endpoint element in configuration must carry for the constructors that look endpoints up by
    ''' configuration, and the Namespace sets the XML namespace of the operation messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.InterRegimes.fr/HR5", ConfigurationName:="ServiceHR.HRService")>  _
    Public Interface HRService
        
        ''' <summary>
        ''' Action "" sends an empty SOAPAction, and ReplyAction "*" accepts a reply whatever its
        ''' action. XmlSerializerFormat makes the messages, faults included, go through
        ''' XmlSerializer, which is why the data classes below carry System.Xml.Serialization
        ''' attributes and not data contract ones.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ConsulterHistorique(ByVal request As ConsulterHistoriqueRequest) As ConsulterHistoriqueResponse
        
        ''' <summary>
        ''' Task-based twin of the operation above, with the same request and response messages. WCF
        ''' treats the two as one operation, so both reach the same service endpoint.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function ConsulterHistoriqueAsync(ByVal request As ConsulterHistoriqueRequest) As System.Threading.Tasks.Task(Of ConsulterHistoriqueResponse)
        
    End Interface
    
    ''' <summary>
    ''' Proxy that forwards each call to the channel ClientBase creates for HRService. The channel
    ''' is opened on first use if Open was not called. After a communication failure the client can
    ''' end up Faulted, and then it can only be aborted, not reused.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class HRServiceClient
        Inherits System.ServiceModel.ClientBase(Of HRService)
        Implements HRService
        
        ''' <summary>
        ''' Uses the client endpoint in configuration whose contract is ServiceHR.HRService.
        ''' ClientBase throws if configuration has no such endpoint, or has more than one and no
        ''' name is given.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the endpoint element by its name attribute, so more than one endpoint for this
        ''' contract can live in configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Binding and behaviours still come from the named endpoint element, but the address in
        ''' the string replaces the configured one, e.g. to point the same binding at a test server.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, but an EndpointAddress can also carry identity and address
        ''' headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all: the caller builds the binding and address in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Sends the whole request message through the channel and waits for the reply. Service
        ''' faults, timeouts and transport errors come out of this call as exceptions, unchanged.
        ''' </summary>
        Public Function ConsulterHistorique(ByVal request As ConsulterHistoriqueRequest) As ConsulterHistoriqueResponse Implements HRService.ConsulterHistorique
            Return MyBase.Channel.ConsulterHistorique(request)
        End Function
        
        ''' <summary>
        ''' Returns as soon as the send is started. A fault or transport error surfaces when the
        ''' Task is awaited, not here.
        ''' </summary>
        Public Function ConsulterHistoriqueAsync(ByVal request As ConsulterHistoriqueRequest) As System.Threading.Tasks.Task(Of ConsulterHistoriqueResponse) Implements HRService.ConsulterHistoriqueAsync
            Return MyBase.Channel.ConsulterHistoriqueAsync(request)
        End Function
        
        ''' <summary>
        ''' Convenience overload that takes each member of the request message as its own argument.
        ''' It copies them into a new ConsulterHistoriqueRequest and hands back only the inner
        ''' result. A Nothing argument is copied as Nothing.
        ''' </summary>
        Public Function ConsulterHistorique(ByVal ContexteLPS As ContexteLPS, ByVal ContexteBAM As ContexteBAM, ByVal Security As SecurityHeaderType, ByVal MessageID As AttributedURIType, ByVal ConsulterHistorique1 As type_consulterHR) As type_consulterHRResponse
            ' A fresh request object is built for each call, so two concurrent calls never share
            ' message state.
            Dim inValue As ConsulterHistoriqueRequest = New ConsulterHistoriqueRequest()
            inValue.ContexteLPS = ContexteLPS
            inValue.ContexteBAM = ContexteBAM
            inValue.Security = Security
            inValue.MessageID = MessageID
            inValue.ConsulterHistorique = ConsulterHistorique1
            ' The cast to the interface makes the call bind to the message-based member and not to
            ' this overload. The request therefore goes through the same path as a direct
            ' ConsulterHistorique(request) call.
            Dim retVal As ConsulterHistoriqueResponse = CType(Me,HRService).ConsulterHistorique(inValue)
            ' Only ConsulterHistoriqueResponse1 is returned, so callers of this overload never see
            ' the response's other members. If the channel handed back Nothing, this dereference
            ' throws NullReferenceException.
            Return retVal.ConsulterHistoriqueResponse1
        End Function
        
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.InterRegimes.fr/HR5")>  _
    Partial Public Class type_consulterHRResponse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing field for CURMED. It stays Nothing until a setter runs or the deserializer fills
        ''' it from a matching element.
        ''' </summary>
        Private cURMEDField As CURMED
        
        ''' <summary>
        ''' Order fixes where the element sits in the XML sequence. XmlSerializer requires that when
        ''' one element of a class is given an Order, all its elements are, so a new element
        ''' property must get one too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CURMED() As CURMED
            Get
                Return Me.cURMEDField
            End Get
            Set
                Me.cURMEDField = value
                ' The event fires after the store and fires even when the new value equals the
                ' old. The string must match the property name exactly for data binding to pick it
                ' up.
                Me.RaisePropertyChanged("CURMED")
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by every setter of this class, including the assignments the deserializer makes
        ''' while reading a response.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so objects used without binding pay
        ''' only for the argument object.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_identite
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written first inside the element because its property has Order 0; nomDetaille comes
        ''' next and dateNaissance last.
        ''' </summary>
        Private nIRcertifieField As type_NIRcertifie
        
        Private nomDetailleField As type_nomDetaille
        
        Private dateNaissanceField As type_naissance
        
        ''' <summary>
        ''' Each of the three child elements may be left Nothing; XmlSerializer then leaves that
        ''' element out of the output.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_beneficiaire
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Single child of the element. A beneficiary with identite left at Nothing serializes as
        ''' an empty element.
        ''' </summary>
        Private identiteField As type_identite
        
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_contratAMO
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NIR-style number sent as an element whose text is the number and whose cle attribute
        ''' sits beside it. See type_NIR_cle_required.
        ''' </summary>
        Private matriculeAssureField As type_NIR_cle_required
        
        ''' <summary>
        ''' Three-part organisme element, written after matriculeAssure because of its Order 1.
        ''' </summary>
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
        
        ''' <summary>
        ''' Replacing the whole type_organisme raises organismeAMO here. Changing one of its codes
        ''' raises only that object's own event, not this one.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_identification_interne
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Has no properties, so XmlSerializer writes it as an empty element and reads back an
        ''' empty object whatever child content arrives. The event never fires unless members are
        ''' added in another part of this partial class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_identification_externe
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same empty shape as type_identification_interne: only the change-notification plumbing,
        ''' no serialized members.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' XmlEnum sets the text written to XML, which differs from the numeric value. Item1 is 0 in
    ''' code but appears as "1" in XML, and Item2 is 1 but appears as "2". Code that casts integers
    ''' to this enum must use 0 and 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Enum type_modeUseSecure
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
    End Enum
    
    ''' <summary>
    ''' With no XmlEnum attributes the member name itself is the XML text, e.g. S is written as "S".
    ''' Reading a letter not listed here makes deserialization throw InvalidOperationException.
    ''' Numeric values follow declaration order, R = 0 through D = 7, so inserting a member shifts
    ''' every later one.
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
    ''' Same mapping as type_modeUseSecure: Item1 reads and writes "1", Item2 "2". Being a separate
    ''' type, values cannot be assigned across the two without a conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Public Enum type_type_carte
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
    End Enum
    
    ''' <summary>
    ''' Here XML text and numeric value happen to line up, so Item3 is both 3 and "3". It belongs to
    ''' a different schema namespace than the enums above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Public Enum type_carteCPS
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
        <System.Xml.Serialization.XmlEnumAttribute("3")>  _
        Item3
        
        <System.Xml.Serialization.XmlEnumAttribute("4")>  _
        Item4
        
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_NIRcertifie
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as an attribute of the NIRcertifie element, next to the number held in Value. A
        ''' Nothing value leaves the attribute out.
        ''' </summary>
        Private cleField As String
        
        ''' <summary>
        ''' Date has no Nothing state, so it defaults to 0001-01-01 until set. Whether it is written
        ''' depends on dateCertificationSpecified.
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
        ''' DataType "date" writes only the calendar date in xs:date form. A time portion set here
        ''' is dropped on the wire and reads back as midnight.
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
        ''' XmlSerializer pairs a property named xxxSpecified with xxx. It writes dateCertification
        ''' only while this is True and sets it True when reading a document that has the attribute.
        ''' Setting only the date leaves this False, so the date is silently not sent.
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
        
        ''' <summary>
        ''' XmlText makes the string the element's own text content, not a child element. The
        ''' element thus holds the number while cle and dateCertification sit on it as attributes.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_NIR_cle_required
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Unlike type_NIRcertifie, this type has only the cle attribute and the text. A Nothing
        ''' cle is left out of the output even though the name suggests it is expected.
        ''' </summary>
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
        ''' Text content of the element, e.g. a matriculeAssure element whose text is the number and
        ''' whose cle attribute carries the key.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_nomDetaille
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Three optional string elements written in the order nomFamille, nomUsuel, prenom. Any
        ''' left Nothing is left out, while an empty string still produces an empty element.
        ''' </summary>
        Private nomFamilleField As String
        
        Private nomUsuelField As String
        
        Private prenomField As String
        
        ''' <summary>
        ''' Order 0 keeps nomFamille first whatever order the properties are set in. Reordering the
        ''' Order values changes the XML the service receives.
        ''' </summary>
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
        Public Property prenom() As String
            Get
                Return Me.prenomField
            End Get
            Set
                Me.prenomField = value
                Me.RaisePropertyChanged("prenom")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_organisme
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The three codes are sent as separate elements, in the order codeRegime, codeCaisse,
        ''' codeCentre. They are plain strings, so the class checks no length or leading zeros, and
        ''' a value reaches the service exactly as set.
        ''' </summary>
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
        
        ''' <summary>
        ''' Last element of the sequence because of its Order 2. A Nothing value leaves the element
        ''' out instead of sending it empty.
        ''' </summary>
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
        
        ''' <summary>
        ''' Shared by the three setters above. Each raises it once per assignment, so setting all
        ''' three codes raises three separate events.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
