' Describes, as serializable classes, the message for one history-consultation call. The request
' carries four SOAP headers and one body element, and the response carries one body element. The
' body nests type_consulterHR, which holds a RequetePersonne, a type_donnees_vitale and a
' type_donnees_CPS, each in its own XML namespace; RequetePersonne in turn nests Sujet,
' Certificat, an Objet array and Validite. Every data class keeps each value in a private field,
' and each setter raises PropertyChanged with the property's name. XmlSerializer attributes fix
' element order, the choice between element and attribute, and namespaces, while the message
' contracts map fields onto SOAP headers and body.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServiceHR
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_support_carte
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the card's internal identification, written as the first child element; while it
        ''' is Nothing, XmlSerializer writes no element for it.
        ''' </summary>
        Private identificationInterneField As type_identification_interne
        
        Private identificationExterneField As type_identification_externe
        
        Private natureField As type_nature
        
        ''' <summary>
        ''' Backs the type attribute; whether that attribute is written depends on typeSpecified,
        ''' not on this value.
        ''' </summary>
        Private typeField As type_type_carte
        
        ''' <summary>
        ''' Paired with typeField by the XmlSerializer naming convention: False, the default,
        ''' suppresses the type attribute on output, and reading a document that carries the
        ''' attribute sets it to True.
        ''' </summary>
        Private typeFieldSpecified As Boolean
        
        Private modeUseSecureField As type_modeUseSecure
        
        ''' <summary>
        ''' Companion flag for modeUseSecureField under the same convention; it starts False, so
        ''' modeUseSecure is not written until a caller sets this flag.
        ''' </summary>
        Private modeUseSecureFieldSpecified As Boolean
        
        ''' <summary>
        ''' Order values 0 and 1 make the serializer write identificationInterne before
        ''' identificationExterne and expect that sequence when reading; once any element member in
        ''' a class has an Order, XmlSerializer requires one on every element member of that class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property identificationInterne() As type_identification_interne
            Get
                Return Me.identificationInterneField
            End Get
            Set
                Me.identificationInterneField = value
                ' The notification fires on every assignment, even when the new value equals the
                ' old one; the string passed must match the property name exactly, or listeners
                ' that bind by name miss the change.
                Me.RaisePropertyChanged("identificationInterne")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property identificationExterne() As type_identification_externe
            Get
                Return Me.identificationExterneField
            End Get
            Set
                Me.identificationExterneField = value
                Me.RaisePropertyChanged("identificationExterne")
            End Set
        End Property
        
        ''' <summary>
        ''' Attributes take no Order; XmlSerializer places them on the start tag of the element that
        ''' represents this object, whatever their position in the class.
        ''' </summary>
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
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property type() As type_type_carte
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                Me.RaisePropertyChanged("type")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML itself; it only decides whether type is
        ''' written. Example: assigning type while leaving typeSpecified False produces no type
        ''' attribute at all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property typeSpecified() As Boolean
            Get
                Return Me.typeFieldSpecified
            End Get
            Set
                Me.typeFieldSpecified = value
                Me.RaisePropertyChanged("typeSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property modeUseSecure() As type_modeUseSecure
            Get
                Return Me.modeUseSecureField
            End Get
            Set
                Me.modeUseSecureField = value
                Me.RaisePropertyChanged("modeUseSecure")
            End Set
        End Property
        
        ''' <summary>
        ''' Follows the same convention as typeSpecified and decides whether the modeUseSecure
        ''' attribute appears.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property modeUseSecureSpecified() As Boolean
            Get
                Return Me.modeUseSecureFieldSpecified
            End Get
            Set
                Me.modeUseSecureFieldSpecified = value
                Me.RaisePropertyChanged("modeUseSecureSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class here declares its own event and its own raiser instead of sharing a base
        ''' class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a subclass or another part of this Partial class can raise the
        ''' notification for members it adds.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so setters can be used before
            ' any binding exists; handlers run synchronously inside the setter, so an exception in
            ' a handler surfaces from the property assignment.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_donnees_vitale
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Card, AMO contract and beneficiary are written as child elements in that order (Order 0
        ''' to 2), and any member left Nothing is omitted.
        ''' </summary>
        Private carteField As type_support_carte
        
        Private contratAMOField As type_contratAMO
        
        Private beneficiaireField As type_beneficiaire
        
        Private niveauField As String
        
        ''' <summary>
        ''' Presets niveau. Because that property has no DefaultValueAttribute, the serializer
        ''' writes the attribute on every instance unless a caller sets it to Nothing. When a
        ''' document lacks the attribute, the value built here stays in place.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.niveauField = "01.00"
        End Sub
        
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
        
        ''' <summary>
        ''' Plain String with no format check; any text assigned is written verbatim as the niveau
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property niveau() As String
            Get
                Return Me.niveauField
            End Get
            Set
                Me.niveauField = value
                Me.RaisePropertyChanged("niveau")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.InterRegimes.fr/HR5")>  _
    Partial Public Class type_consulterHR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Groups the three parts of the consultation, the person request, the card data and the
        ''' CPS data, written in Order 0 to 2.
        ''' </summary>
        Private requetePersonneField As RequetePersonne
        
        Private donneesVitaleField As type_donnees_vitale
        
        Private donneesCPSField As type_donnees_CPS
        
        ''' <summary>
        ''' The Namespace here overrides the class namespace, so the RequetePersonne element is
        ''' qualified by the request schema's namespace while its container keeps its own; a reader
        ''' expecting the container namespace would not recognise the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0", Order:=0)>  _
        Public Property RequetePersonne() As RequetePersonne
            Get
                Return Me.requetePersonneField
            End Get
            Set
                Me.requetePersonneField = value
                Me.RaisePropertyChanged("RequetePersonne")
            End Set
        End Property
        
        ''' <summary>
        ''' Card data element, qualified by the same namespace that type_donnees_vitale declares on
        ''' its own XmlType.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale", Order:=1)>  _
        Public Property donneesVitale() As type_donnees_vitale
            Get
                Return Me.donneesVitaleField
            End Get
            Set
                Me.donneesVitaleField = value
                Me.RaisePropertyChanged("donneesVitale")
            End Set
        End Property
        
        ''' <summary>
        ''' CPS data element, third in sequence, in a namespace distinct from both of its siblings.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS", Order:=2)>  _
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
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class RequetePersonne
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Date is a value type, so an unassigned request still writes a Date element holding the
        ''' type's default value rather than omitting it.
        ''' </summary>
        Private dateField As Date
        
        Private fonctionField As Simple_Code
        
        ''' <summary>
        ''' RequetePersonneSujet and the classes beneath it are marked AnonymousType, so they map to
        ''' inline schema types with no name of their own; only their element names identify them in
        ''' XML.
        ''' </summary>
        Private sujetField As RequetePersonneSujet
        
        Private pGMD_VersionField As String
        
        Private pGMD_ProfilField As String
        
        Private profil_VersionField As String
        
        Private contratEchangeField As String
        
        ''' <summary>
        ''' Presets three attributes to the same strings named in their DefaultValueAttribute.
        ''' XmlSerializer skips an attribute whose value equals its declared default, so a fresh
        ''' RequetePersonne writes none of the three; when reading, an absent attribute leaves the
        ''' preset in place. Example: PGMD_Version stays "1.4" and is not written, and setting it to
        ''' "1.5" makes the attribute appear.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.pGMD_VersionField = "1.4"
            Me.pGMD_ProfilField = "WPSREQ"
            Me.profil_VersionField = "1.7"
        End Sub
        
        ''' <summary>
        ''' DataType date writes only the calendar part, in xs:date form; any time of day in the
        ''' value is dropped on output and reads back as midnight.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=0)>  _
        Public Property [Date]() As Date
            Get
                Return Me.dateField
            End Get
            Set
                Me.dateField = value
                Me.RaisePropertyChanged("Date")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Fonction() As Simple_Code
            Get
                Return Me.fonctionField
            End Get
            Set
                Me.fonctionField = value
                Me.RaisePropertyChanged("Fonction")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Sujet() As RequetePersonneSujet
            Get
                Return Me.sujetField
            End Get
            Set
                Me.sujetField = value
                Me.RaisePropertyChanged("Sujet")
            End Set
        End Property
        
        ''' <summary>
        ''' Keep this DefaultValueAttribute identical to the constructor preset: if the two differ,
        ''' the preset is written on every message, and a document lacking the attribute reads back
        ''' as the preset rather than the declared default.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute("1.4")>  _
        Public Property PGMD_Version() As String
            Get
                Return Me.pGMD_VersionField
            End Get
            Set
                Me.pGMD_VersionField = value
                Me.RaisePropertyChanged("PGMD_Version")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute("WPSREQ")>  _
        Public Property PGMD_Profil() As String
            Get
                Return Me.pGMD_ProfilField
            End Get
            Set
                Me.pGMD_ProfilField = value
                Me.RaisePropertyChanged("PGMD_Profil")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute("1.7")>  _
        Public Property Profil_Version() As String
            Get
                Return Me.profil_VersionField
            End Get
            Set
                Me.profil_VersionField = value
                Me.RaisePropertyChanged("Profil_Version")
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike the three attributes above, ContratEchange has no preset and stays Nothing, which
        ''' the serializer omits.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ContratEchange() As String
            Get
                Return Me.contratEchangeField
            End Get
            Set
                Me.contratEchangeField = value
                Me.RaisePropertyChanged("ContratEchange")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class RequetePersonneSujet
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Sole content of Sujet; while Certificat is Nothing, a non-Nothing Sujet serializes as an
        ''' empty element.
        ''' </summary>
        Private certificatField As RequetePersonneSujetCertificat
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Certificat() As RequetePersonneSujetCertificat
            Get
                Return Me.certificatField
            End Get
            Set
                Me.certificatField = value
                Me.RaisePropertyChanged("Certificat")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class RequetePersonneSujetCertificat
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Held as an array, so the setter only sees whole-array replacement: PropertyChanged fires
        ''' when the array is swapped, never when one of its items changes.
        ''' </summary>
        Private objetField() As RequetePersonneSujetCertificatObjet
        
        Private validiteField As RequetePersonneSujetCertificatValidite
        
        ''' <summary>
        ''' The explicit element name writes each array item as a sibling Objet element with no
        ''' wrapping container; a Nothing or empty array writes no Objet at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Objet", Order:=0)>  _
        Public Property Objet() As RequetePersonneSujetCertificatObjet()
            Get
                Return Me.objetField
            End Get
            Set
                Me.objetField = value
                Me.RaisePropertyChanged("Objet")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Validite() As RequetePersonneSujetCertificatValidite
            Get
                Return Me.validiteField
            End Get
            Set
                Me.validiteField = value
                Me.RaisePropertyChanged("Validite")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class RequetePersonneSujetCertificatObjet
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' One certificate object: Code is its only child element, and the other four string
        ''' properties go out as attributes of the same element.
        ''' </summary>
        Private codeField As String
        
        Private aField As String
        
        Private lField As String
        
        Private vField As String
        
        Private qField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
                Me.RaisePropertyChanged("Code")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property A() As String
            Get
                Return Me.aField
            End Get
            Set
                Me.aField = value
                Me.RaisePropertyChanged("A")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property L() As String
            Get
                Return Me.lField
            End Get
            Set
                Me.lField = value
                Me.RaisePropertyChanged("L")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property V() As String
            Get
                Return Me.vField
            End Get
            Set
                Me.vField = value
                Me.RaisePropertyChanged("V")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Q() As String
            Get
                Return Me.qField
            End Get
            Set
                Me.qField = value
                Me.RaisePropertyChanged("Q")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class RequetePersonneSujetCertificatValidite
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Debut and Fin are value-type dates with no Specified companion, so both elements are
        ''' always written, default values included; nothing here checks that Fin falls after Debut.
        ''' </summary>
        Private debutField As Date
        
        Private finField As Date
        
        Private qField As String
        
        ''' <summary>
        ''' Uses the same xs:date mapping as RequetePersonne.Date, so time of day is not preserved.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=0)>  _
        Public Property Debut() As Date
            Get
                Return Me.debutField
            End Get
            Set
                Me.debutField = value
                Me.RaisePropertyChanged("Debut")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=1)>  _
        Public Property Fin() As Date
            Get
                Return Me.finField
            End Get
            Set
                Me.finField = value
                Me.RaisePropertyChanged("Fin")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Q() As String
            Get
                Return Me.qField
            End Get
            Set
                Me.qField = value
                Me.RaisePropertyChanged("Q")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class ConsulterHistoriqueRequest
        
        ''' <summary>
        ''' Each MessageHeader field maps one to one onto a SOAP header in the namespace given; the
        ''' header element takes the field's name, so renaming a field changes what goes on the
        ''' wire.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
        Public ContexteBAM As ContexteBAM
        
        ''' <summary>
        ''' WS-Security header; the namespace string is split across two source lines only for
        ''' length, and the concatenation forms a single URI.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.x"& _ 
            "sd")>  _
        Public Security As SecurityHeaderType
        
        ''' <summary>
        ''' WS-Addressing message identifier, sent as its own header.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' With IsWrapped set to False, this member is written directly inside the SOAP body as a
        ''' ConsulterHistorique element, with no operation wrapper around it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.InterRegimes.fr/HR5", Order:=0)>  _
        Public ConsulterHistorique As type_consulterHR
        
        ''' <summary>
        ''' Leaves every header and the body Nothing, so callers fill the public fields afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the five arguments as given, without checks; the parameters shadow the fields,
        ''' which is why each assignment is qualified with Me.
        ''' </summary>
        Public Sub New(ByVal ContexteLPS As ContexteLPS, ByVal ContexteBAM As ContexteBAM, ByVal Security As SecurityHeaderType, ByVal MessageID As AttributedURIType, ByVal ConsulterHistorique As type_consulterHR)
            MyBase.New
            Me.ContexteLPS = ContexteLPS
            Me.ContexteBAM = ContexteBAM
            Me.Security = Security
            Me.MessageID = MessageID
            Me.ConsulterHistorique = ConsulterHistorique
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class ConsulterHistoriqueResponse
        
        ''' <summary>
        ''' Name overrides the field name, so the body element is read and written as
        ''' ConsulterHistoriqueResponse even though the field ends in 1; dropping Name would change
        ''' the expected element name, and the reply body would no longer bind to this field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="ConsulterHistoriqueResponse", [Namespace]:="http://www.InterRegimes.fr/HR5", Order:=0)>  _
        Public ConsulterHistoriqueResponse1 As type_consulterHRResponse
        
        ''' <summary>
        ''' Leaves the body field Nothing until it is assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body object as is, with no validation.
        ''' </summary>
        Public Sub New(ByVal ConsulterHistoriqueResponse1 As type_consulterHRResponse)
            MyBase.New
            Me.ConsulterHistoriqueResponse1 = ConsulterHistoriqueResponse1
        End Sub
    End Class
    
End Namespace
