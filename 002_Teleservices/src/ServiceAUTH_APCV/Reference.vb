' Defines the XML message types for two context operations in one XML namespace: destroying a
' context, and returning a context together with a profile. XmlSerializer drives the data path. It
' creates each object with its parameterless constructor, fills properties from XML elements (in
' their declared Order) and from attributes, and writes them back in the same layout. Each class
' keeps its values in private fields behind properties. Every setter stores the value and then
' raises PropertyChanged, so observers see each change. Responses nest:
' RestituerContexteApCVRepType holds a context and a ProfilApCVType, which in turn holds
' identification, user and individual data.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServiceAUTH_APCV
    
    ''' <summary>
    ''' Response to the context-destroy request: CodeStatut is its only child element, while
    ''' version, horodatage and ID are attributes on the enclosing element. All classes here share
    ''' one XmlType namespace, so incoming elements in any other namespace are not bound to these
    ''' properties.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class DetruireContexteApCVRepType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeStatutField As CodeStatutDetruireContexteApCVType
        
        ''' <summary>
        ''' Starts as "1.0" because the field initializer runs in the constructor that XmlSerializer
        ''' calls before reading attributes. A message with no version attribute therefore still
        ''' deserializes as "1.0". With no DefaultValue attribute, the value is written out whenever
        ''' it is not Nothing.
        ''' </summary>
        Private versionField As String = "1.0"
        
        ''' <summary>
        ''' DateTime is a value type, so horodatage can never be absent. An instance whose
        ''' horodatage was never set serializes Date.MinValue as an xs:dateTime string.
        ''' </summary>
        Private horodatageField As System.DateTime
        
        Private idField As String
        
        ''' <summary>
        ''' XmlSerializer requires that once one element member of a class carries Order, every
        ''' element member of that class does too. A new element property added without Order makes
        ''' the serializer throw when it builds the mapping.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CodeStatut() As CodeStatutDetruireContexteApCVType
            Get
                Return Me.codeStatutField
            End Get
            Set
                Me.codeStatutField = value
                Me.RaisePropertyChanged("CodeStatut")
            End Set
        End Property
        
        ''' <summary>
        ''' Mapped as an attribute of the message element, not as a child element, so it takes no
        ''' Order. With no name given, the lower-case property name version is also the XML
        ''' attribute name.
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
        ''' DataType "ID" maps the attribute to xs:ID. Under XML Schema, such values must be NCNames
        ''' (no leading digit, no colon) and unique within one document.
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
        ''' Subscribers are notified only after a setter has stored its new value, so a handler
        ''' reading the property sees the updated value.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Called by every setter in the class. The hidden PropertyChangedEvent backing field is
        ''' copied to a local first. This way, a handler removed on another thread between the null
        ''' test and the call cannot cause a null dereference. There is no equality check: setting
        ''' ID = "a" and then ID = "a" again raises two notifications. The string passed must match
        ''' the property name exactly, including lower-case names such as version, or listeners
        ''' keyed on the name will miss the change.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscriber the local is Nothing and the notification is skipped without
            ' error.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Request-side context that holds only Identifiant. Unlike ContexteApCVRepType, it carries
    ''' neither a validity end date nor a token.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class ContexteApCVReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Nothing value makes XmlSerializer omit the Identifiant element entirely rather than
        ''' write an empty one.
        ''' </summary>
        Private identifiantField As String
        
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
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for destroying a context: the ContexteApCV child element wraps a
    ''' ContexteApCVReqType, and version sits beside it as an attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class DetruireContexteApCVReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' If left Nothing, no ContexteApCV element is written, so the request carries no
        ''' Identifiant at all.
        ''' </summary>
        Private contexteApCVField As ContexteApCVReqType
        
        ''' <summary>
        ''' Same "1.0" default as the response types. Each class holds its own copy, so changing one
        ''' instance or class does not affect the others.
        ''' </summary>
        Private versionField As String = "1.0"
        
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
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Response carrying the context and profile: the child elements run CodeStatut, ContexteApCV,
    ''' ProfilApCV in Order 0, 1, 2, followed by the same version, horodatage and ID attributes as
    ''' the destroy response. Its status uses CodeStatutRestituerContexteApCVType, a separate type
    ''' from the destroy response's status, so the two cannot be assigned to each other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class RestituerContexteApCVRepType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeStatutField As CodeStatutRestituerContexteApCVType
        
        ''' <summary>
        ''' Uses the response-side context type, which adds DateFinValidite and TokenApCV to
        ''' Identifiant.
        ''' </summary>
        Private contexteApCVField As ContexteApCVRepType
        
        ''' <summary>
        ''' Root of the nested profile tree: ProfilApCVType leads to IdentificationProfilApCVType,
        ''' to UtilisateurType and its IdentitePatientType, and to an array of IndividuType.
        ''' </summary>
        Private profilApCVField As ProfilApCVType
        
        ''' <summary>
        ''' Defaults to "1.0" for the same constructor-then-attributes reason as in the destroy
        ''' response.
        ''' </summary>
        Private versionField As String = "1.0"
        
        Private horodatageField As System.DateTime
        
        Private idField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CodeStatut() As CodeStatutRestituerContexteApCVType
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Context returned by the service, serialized as three child elements in fixed Order: the
    ''' validity end date, the identifier and a token string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class ContexteApCVRepType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' DateTime with no Specified companion property, so DateFinValidite is always written. An
        ''' unset instance emits Date.MinValue rather than omitting the element.
        ''' </summary>
        Private dateFinValiditeField As System.DateTime
        
        Private identifiantField As String
        
        ''' <summary>
        ''' Held as a plain string that nothing in this class checks, trims or parses. A Nothing
        ''' value drops the TokenApCV element on output.
        ''' </summary>
        Private tokenApCVField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property DateFinValidite() As Date
            Get
                Return Me.dateFinValiditeField
            End Get
            Set
                Me.dateFinValiditeField = value
                Me.RaisePropertyChanged("DateFinValidite")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Identifiant() As String
            Get
                Return Me.identifiantField
            End Get
            Set
                Me.identifiantField = value
                Me.RaisePropertyChanged("Identifiant")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property TokenApCV() As String
            Get
                Return Me.tokenApCVField
            End Get
            Set
                Me.tokenApCVField = value
                Me.RaisePropertyChanged("TokenApCV")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Profile returned inside the context response: Identification first, then Utilisateur, then
    ''' any number of Individu entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class ProfilApCVType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identificationField As IdentificationProfilApCVType
        
        Private utilisateurField As UtilisateurType
        
        ''' <summary>
        ''' Array field, so a caller reading Individu gets the same array instance that is stored
        ''' here.
        ''' </summary>
        Private individuField() As IndividuType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Identification() As IdentificationProfilApCVType
            Get
                Return Me.identificationField
            End Get
            Set
                Me.identificationField = value
                Me.RaisePropertyChanged("Identification")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Utilisateur() As UtilisateurType
            Get
                Return Me.utilisateurField
            End Get
            Set
                Me.utilisateurField = value
                Me.RaisePropertyChanged("Utilisateur")
            End Set
        End Property
        
        ''' <summary>
        ''' Naming the element on an array property makes XmlSerializer flatten it: each entry
        ''' becomes its own Individu element directly under the profile, with no wrapping list
        ''' element. Replacing an entry inside the array raises no PropertyChanged; only assigning a
        ''' whole new array through this setter does.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Individu", Order:=2)>  _
        Public Property Individu() As IndividuType()
            Get
                Return Me.individuField
            End Get
            Set
                Me.individuField = value
                Me.RaisePropertyChanged("Individu")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Has no child elements: numSerie and type are both attributes on the Identification element,
    ''' so this class uses no Order at all.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class IdentificationProfilApCVType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private numSerieField As String
        
        Private typeField As TypeCarteType
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property numSerie() As String
            Get
                Return Me.numSerieField
            End Get
            Set
                Me.numSerieField = value
                Me.RaisePropertyChanged("numSerie")
            End Set
        End Property
        
        ''' <summary>
        ''' An XmlAttribute property must map to a value that XmlSerializer can write as attribute
        ''' text, so TypeCarteType has to be such a type. With no name given, the attribute is named
        ''' type, exactly as the property is.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property type() As TypeCarteType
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
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Groups the patient identity and CarteVitaleIndividu under the Utilisateur element, with
    ''' IdentitePatient written first.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class UtilisateurType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Nothing value here omits the whole IdentitePatient subtree, including INSACTIF and
        ''' TIQ.
        ''' </summary>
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
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Two child elements, INSACTIF then TIQ. With no explicit element name, the property names as
    ''' they stand are also the XML element names. Renaming either property without adding an
    ''' XmlElement name would change the XML this class reads and writes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class IdentitePatientType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private iNSACTIFField As IdentifiantNationalSante
        
        Private tIQField As TraitsDIdentite
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property INSACTIF() As IdentifiantNationalSante
            Get
                Return Me.iNSACTIFField
            End Get
            Set
                Me.iNSACTIFField = value
                Me.RaisePropertyChanged("INSACTIF")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property TIQ() As TraitsDIdentite
            Get
                Return Me.tIQField
            End Get
            Set
                Me.tIQField = value
                Me.RaisePropertyChanged("TIQ")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same guarded raise as in the other classes. Each class carries its own copy because they
        ''' share no base class other than Object.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
