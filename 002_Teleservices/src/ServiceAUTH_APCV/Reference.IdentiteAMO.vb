' Defines XML-serializable data classes that XmlSerializer reads and writes through their public
' properties. Order values set the sequence of child elements, XmlAttribute properties become
' attributes and XmlText properties become the element's text content. The classes nest:
' CarteVitaleIndividuType holds an IdentiteAMOType, which holds a DateNaissanceType, an NIRType
' and a ContratAMOType, and ContratAMOType holds a second NIRType and an OrganismeAMOType;
' IdentifiantNationalSante holds a Matricule in the same way. Every setter stores its value and
' then raises PropertyChanged with the property's own name, so any bound observer sees each
' assignment. No setter validates or converts what it receives.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServiceAUTH_APCV
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class IdentifiantNationalSante
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the Matricule written as the first child element. It stays Nothing until assigned,
        ''' and stays Nothing after deserializing a document that has no IdIndividu element.
        ''' </summary>
        Private idIndividuField As Matricule
        
        Private oIDField As String
        
        ''' <summary>
        ''' Date is a value type, so this field can never be Nothing and defaults to Date.MinValue.
        ''' That is why presence is tracked by the separate flag below rather than by the value
        ''' itself.
        ''' </summary>
        Private dateDebField As Date
        
        ''' <summary>
        ''' Backs DateDebSpecified. XmlSerializer pairs a property named X with XSpecified: when the
        ''' flag is False the DateDeb element is left out on write, and reading a document that
        ''' contains DateDeb sets it to True.
        ''' </summary>
        Private dateDebFieldSpecified As Boolean
        
        Private dateFinField As Date
        
        Private dateFinFieldSpecified As Boolean
        
        ''' <summary>
        ''' VB creates a hidden delegate field named PropertyChangedEvent for this event.
        ''' RaisePropertyChanged reads that field directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdIndividu() As Matricule
            Get
                Return Me.idIndividuField
            End Get
            Set
                Me.idIndividuField = value
                ' The field is stored before the event is raised so that a handler reading
                ' IdIndividu already sees the new value. The event fires on every assignment,
                ' including when the same reference is assigned again.
                Me.RaisePropertyChanged("IdIndividu")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=2)>  _
        Public Property DateDeb() As Date
            Get
                Return Me.dateDebField
            End Get
            Set
                ' Assigning DateDeb does not set DateDebSpecified. A caller that wants the element
                ' written must also set DateDebSpecified to True, or the date is silently left out
                ' of the XML.
                Me.dateDebField = value
                Me.RaisePropertyChanged("DateDeb")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateDebSpecified() As Boolean
            Get
                Return Me.dateDebFieldSpecified
            End Get
            Set
                ' Setting this flag to False hides DateDeb from serialization even when
                ' dateDebField holds a real date. The flag itself never appears in the XML because
                ' of XmlIgnore.
                Me.dateDebFieldSpecified = value
                Me.RaisePropertyChanged("DateDebSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=3)>  _
        Public Property DateFin() As Date
            Get
                Return Me.dateFinField
            End Get
            Set
                ' Same pairing as DateDeb: the value is only written when DateFinSpecified is
                ' True, and assigning here leaves that flag unchanged.
                Me.dateFinField = value
                Me.RaisePropertyChanged("DateFin")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateFinSpecified() As Boolean
            Get
                Return Me.dateFinFieldSpecified
            End Get
            Set
                ' Raises "DateFinSpecified", not "DateFin", so observers of the date itself are
                ' not told when its visibility in the XML changes.
                Me.dateFinFieldSpecified = value
                Me.RaisePropertyChanged("DateFinSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class has its own copy of this helper because the event's backing field belongs to
        ''' that class. Derived classes can call it since it is Protected.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local first so that the null check and the call use the
            ' same delegate. If a handler is removed between the two steps, the call still goes to
            ' the copied list instead of reading the field again.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' Handlers run synchronously on the setter's thread before the setter returns. An
                ' exception thrown by a handler escapes from the setter after the field has
                ' already been changed.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class Matricule
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the first of three string child elements, written in the order NumIdentifiant,
        ''' Cle, TypeMatricule. A Nothing string produces no element at all, while an empty string
        ''' produces an empty element.
        ''' </summary>
        Private numIdentifiantField As String
        
        Private cleField As String
        
        Private typeMatriculeField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NumIdentifiant() As String
            Get
                Return Me.numIdentifiantField
            End Get
            Set
                Me.numIdentifiantField = value
                ' The name passed here matches the property name exactly; observers that filter on
                ' PropertyName rely on that match.
                Me.RaisePropertyChanged("NumIdentifiant")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                ' Cle accepts any string, including Nothing. No link to NumIdentifiant is checked
                ' here.
                Me.cleField = value
                Me.RaisePropertyChanged("Cle")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property TypeMatricule() As String
            Get
                Return Me.typeMatriculeField
            End Get
            Set
                Me.typeMatriculeField = value
                Me.RaisePropertyChanged("TypeMatricule")
            End Set
        End Property
        
        ''' <summary>
        ''' Same delegate-copy pattern as the other classes; it raises only this Matricule's own
        ''' event, not its parent's.
        ''' </summary>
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class TraitsDIdentite
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the first of six string child elements, written in the order NomNaissance, Prenom,
        ''' ListePrenom, Sexe, DateNaissance, LieuNaissance. None is parsed or checked.
        ''' </summary>
        Private nomNaissanceField As String
        
        Private prenomField As String
        
        Private listePrenomField As String
        
        Private sexeField As String
        
        ''' <summary>
        ''' DateNaissance here is a plain string element, unlike IdentiteAMOType.DateNaissance. It
        ''' carries no rang attribute and is not read as a date, so its text goes through unchanged
        ''' in both directions.
        ''' </summary>
        Private dateNaissanceField As String
        
        Private lieuNaissanceField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Prenom() As String
            Get
                Return Me.prenomField
            End Get
            Set
                Me.prenomField = value
                Me.RaisePropertyChanged("Prenom")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ListePrenom() As String
            Get
                Return Me.listePrenomField
            End Get
            Set
                Me.listePrenomField = value
                Me.RaisePropertyChanged("ListePrenom")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Sexe() As String
            Get
                Return Me.sexeField
            End Get
            Set
                Me.sexeField = value
                ' Any string is stored as given; the allowed values for Sexe are not checked
                ' anywhere in this class.
                Me.RaisePropertyChanged("Sexe")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property DateNaissance() As String
            Get
                Return Me.dateNaissanceField
            End Get
            Set
                Me.dateNaissanceField = value
                ' The text is kept exactly as supplied, so no date format is enforced or
                ' normalized when it is written or read.
                Me.RaisePropertyChanged("DateNaissance")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property LieuNaissance() As String
            Get
                Return Me.lieuNaissanceField
            End Get
            Set
                Me.lieuNaissanceField = value
                Me.RaisePropertyChanged("LieuNaissance")
            End Set
        End Property
        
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class CarteVitaleIndividuType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The single IdentiteAMO element is the only child of this class. A document without it
        ''' leaves this field Nothing, so callers walking down to IdentiteAMO.ContratAMO must check
        ''' each level for Nothing.
        ''' </summary>
        Private identiteAMOField As IdentiteAMOType
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdentiteAMO() As IdentiteAMOType
            Get
                Return Me.identiteAMOField
            End Get
            Set
                Me.identiteAMOField = value
                ' Replacing the whole IdentiteAMOType raises one event here. Later changes made
                ' inside that object raise events only on the inner object.
                Me.RaisePropertyChanged("IdentiteAMO")
            End Set
        End Property
        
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class IdentiteAMOType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the first of seven child elements, written in the order NomFamille, NomUsage,
        ''' Prenom, Qualite, DateNaissance, NIRCertifie, ContratAMO. The last three are nested
        ''' objects that serialize with their own attributes and text.
        ''' </summary>
        Private nomFamilleField As String
        
        Private nomUsageField As String
        
        Private prenomField As String
        
        ''' <summary>
        ''' The schema type of Qualite is integer, but the value is held as text. No numeric
        ''' conversion happens in this class, so the digits are stored exactly as received.
        ''' </summary>
        Private qualiteField As String
        
        Private dateNaissanceField As DateNaissanceType
        
        ''' <summary>
        ''' Uses the same NIRType as ContratAMOType.NIRAssure. The two differ only in the element
        ''' name, which comes from the property name, not from the type.
        ''' </summary>
        Private nIRCertifieField As NIRType
        
        Private contratAMOField As ContratAMOType
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NomFamille() As String
            Get
                Return Me.nomFamilleField
            End Get
            Set
                Me.nomFamilleField = value
                Me.RaisePropertyChanged("NomFamille")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property NomUsage() As String
            Get
                Return Me.nomUsageField
            End Get
            Set
                Me.nomUsageField = value
                Me.RaisePropertyChanged("NomUsage")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Prenom() As String
            Get
                Return Me.prenomField
            End Get
            Set
                Me.prenomField = value
                Me.RaisePropertyChanged("Prenom")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=3)>  _
        Public Property Qualite() As String
            Get
                Return Me.qualiteField
            End Get
            Set
                ' No check is made that the string holds digits; whatever is assigned is what the
                ' serializer is given.
                Me.qualiteField = value
                Me.RaisePropertyChanged("Qualite")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property DateNaissance() As DateNaissanceType
            Get
                Return Me.dateNaissanceField
            End Get
            Set
                ' A Nothing DateNaissanceType omits the whole element, together with its rang
                ' attribute.
                Me.dateNaissanceField = value
                Me.RaisePropertyChanged("DateNaissance")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property NIRCertifie() As NIRType
            Get
                Return Me.nIRCertifieField
            End Get
            Set
                Me.nIRCertifieField = value
                Me.RaisePropertyChanged("NIRCertifie")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property ContratAMO() As ContratAMOType
            Get
                Return Me.contratAMOField
            End Get
            Set
                Me.contratAMOField = value
                Me.RaisePropertyChanged("ContratAMO")
            End Set
        End Property
        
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class DateNaissanceType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' rang is written as an attribute and Value as the element's text. For example, rang "2"
        ''' with Value "x" under IdentiteAMOType gives DateNaissance rang="2" containing x, with the
        ''' element name taken from the parent property.
        ''' </summary>
        Private rangField As String
        
        Private valueField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>  _
        Public Property rang() As String
            Get
                ' The attribute's schema type is integer, but it is kept as a string, so nothing
                ' is converted here.
                Return Me.rangField
            End Get
            Set
                Me.rangField = value
                ' The raised name is lowercase "rang" to match the property name. Handlers that
                ' compare names with a case-sensitive comparison must use the same spelling.
                Me.RaisePropertyChanged("rang")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' VB is case-insensitive, so inside this setter, value is the setter's implicit
                ' parameter and not the Value property. Renaming either one needs care to keep
                ' this line storing the argument.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class NIRType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' cle becomes an attribute and Value becomes the text of whichever element holds this
        ''' type, NIRCertifie or NIRAssure. A Nothing cle leaves the attribute out while the text is
        ''' still written.
        ''' </summary>
        Private cleField As String
        
        Private valueField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                Me.cleField = value
                ' Raises the lowercase name "cle", which differs in case from Matricule's "Cle".
                ' Shared handlers should not assume one spelling for both.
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
                ' Here too, value is the setter parameter; the case-insensitive match with the
                ' Value property means this stores the argument, not the current property value.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class ContratAMOType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds two child elements in the order NIRAssure, OrganismeAMO. Both are nested objects
        ''' that stay Nothing, and are omitted from the XML, until assigned.
        ''' </summary>
        Private nIRAssureField As NIRType
        
        Private organismeAMOField As OrganismeAMOType
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NIRAssure() As NIRType
            Get
                Return Me.nIRAssureField
            End Get
            Set
                Me.nIRAssureField = value
                ' The event reports replacement of the NIRType reference only. Edits to cle or
                ' Value on the same instance raise events on that NIRType, not here.
                Me.RaisePropertyChanged("NIRAssure")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property OrganismeAMO() As OrganismeAMOType
            Get
                Return Me.organismeAMOField
            End Get
            Set
                Me.organismeAMOField = value
                Me.RaisePropertyChanged("OrganismeAMO")
            End Set
        End Property
        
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class OrganismeAMOType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' All three fields are written as attributes of one element with no child elements. For
        ''' example, codes "a", "b" and "c" give one element with codeRegime="a", codeCaisse="b" and
        ''' codeCentre="c". Any code left as Nothing is simply not written.
        ''' </summary>
        Private codeRegimeField As String
        
        Private codeCaisseField As String
        
        Private codeCentreField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeRegime() As String
            Get
                Return Me.codeRegimeField
            End Get
            Set
                ' The codes are kept as strings with no length or format check. Leading zeros or
                ' other formatting in the text are kept as given.
                Me.codeRegimeField = value
                Me.RaisePropertyChanged("codeRegime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeCaisse() As String
            Get
                Return Me.codeCaisseField
            End Get
            Set
                Me.codeCaisseField = value
                Me.RaisePropertyChanged("codeCaisse")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeCentre() As String
            Get
                Return Me.codeCentreField
            End Get
            Set
                Me.codeCentreField = value
                Me.RaisePropertyChanged("codeCentre")
            End Set
        End Property
        
        ''' <summary>
        ''' Same delegate-copy pattern as every class here. Handlers receive this OrganismeAMOType
        ''' as sender, so a listener on a parent object must subscribe here to hear about code
        ''' changes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
