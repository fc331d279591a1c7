' Holds the object model that XmlSerializer maps to and from XML in one shared namespace. A
' UtilisateurType nests an IdentitePatientType (an IdentifiantNationalSante with its Matricule and
' optional dates, plus TraitsDIdentite) and a CarteVitaleIndividuType wrapping an IdentiteAMOType;
' IdentificationProfilApCVType stands apart with two attributes. Each class keeps its state in
' private fields behind properties. Each setter stores the value and then raises PropertyChanged
' through the class's own RaisePropertyChanged, so bound views and the serializer see the same
' data. Element Order values fix the child sequence written for every class, so member layout must
' follow the message layout.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServiceAUTH_APCV_test
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class IdentificationProfilApCVType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing value for numSerie, which is written as an XML attribute rather than a child
        ''' element; while it is Nothing the serializer writes no numSerie attribute at all.
        ''' </summary>
        Private numSerieField As String
        
        ''' <summary>
        ''' Holds the value emitted as the type attribute; this class only stores it and leaves its
        ''' allowed values to TypeCarteType.
        ''' </summary>
        Private typeField As TypeCarteType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property numSerie() As String
            Get
                ' Getters return the stored field directly, so reading never raises
                ' PropertyChanged and never copies nested objects.
                Return Me.numSerieField
            End Get
            Set
                Me.numSerieField = value
                ' The field is assigned before the event fires, so a handler that reads numSerie
                ' already sees the new value; the event fires on every set, even when the same
                ' value is stored again.
                Me.RaisePropertyChanged("numSerie")
            End Set
        End Property
        
        '''<remarks/>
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
        
        ''' <summary>
        ''' Declaring the event makes VB create the hidden PropertyChangedEvent delegate field that
        ''' RaisePropertyChanged reads; there are no subscribers until a binding or caller adds a
        ''' handler.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared by every setter of this class. The name passed in must match the property name
        ''' exactly, because listeners match on that string; renaming a property without updating
        ''' its literal leaves bindings stale.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local first, so a handler removed on another thread
            ' between the check and the call cannot turn the invocation into a null call.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the method returns without doing anything, which is the normal
            ' case during deserialization.
            If (Not (propertyChanged) Is Nothing) Then
                ' Sender is this instance and the arguments carry only the property name, so
                ' listeners must read the new value back through the property.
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
    Partial Public Class UtilisateurType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Child element at position 0; while it is Nothing the serializer omits the
        ''' IdentitePatient element instead of writing an empty one.
        ''' </summary>
        Private identitePatientField As IdentitePatientType
        
        ''' <summary>
        ''' Second child. Holding a separate object lets the patient identity and the card data be
        ''' filled independently.
        ''' </summary>
        Private carteVitaleIndividuField As CarteVitaleIndividuType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdentitePatient() As IdentitePatientType
            Get
                Return Me.identitePatientField
            End Get
            Set
                Me.identitePatientField = value
                ' Order 0 here and Order 1 on CarteVitaleIndividu make IdentitePatient always come
                ' first on write. Any member added later needs its own Order, because
                ' XmlSerializer rejects a type where only some elements carry one.
                Me.RaisePropertyChanged("IdentitePatient")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CarteVitaleIndividu() As CarteVitaleIndividuType
            Get
                Return Me.carteVitaleIndividuField
            End Get
            Set
                Me.carteVitaleIndividuField = value
                ' Replacing the whole child object raises a change for CarteVitaleIndividu only.
                ' Edits made inside the child raise events on the child, not on this instance.
                Me.RaisePropertyChanged("CarteVitaleIndividu")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class IdentitePatientType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Stores the INSACTIF child. The identifier is a full IdentifiantNationalSante object, so
        ''' a null here drops its matricule, OID and dates together.
        ''' </summary>
        Private iNSACTIFField As IdentifiantNationalSante
        
        ''' <summary>
        ''' Stores the TIQ child, a TraitsDIdentite whose birth date is plain text and is not
        ''' checked as a date here.
        ''' </summary>
        Private tIQField As TraitsDIdentite
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property INSACTIF() As IdentifiantNationalSante
            Get
                Return Me.iNSACTIFField
            End Get
            Set
                Me.iNSACTIFField = value
                ' The literal "INSACTIF" matches the property name's unusual casing exactly, as
                ' RaisePropertyChanged requires.
                Me.RaisePropertyChanged("INSACTIF")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property TIQ() As TraitsDIdentite
            Get
                Return Me.tIQField
            End Get
            Set
                Me.tIQField = value
                ' Setting TIQ to Nothing is allowed and raises a change like any other value; the
                ' element then disappears from the written XML.
                Me.RaisePropertyChanged("TIQ")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class IdentifiantNationalSante
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Matricule child written first. It is a reference, so two IdentifiantNationalSante
        ''' instances can share one Matricule and see each other's edits.
        ''' </summary>
        Private idIndividuField As Matricule
        
        ''' <summary>
        ''' Plain string written second; no format is enforced, so whatever text is stored is
        ''' written as is.
        ''' </summary>
        Private oIDField As String
        
        ''' <summary>
        ''' Date is a value type and cannot be Nothing, so an unset start date sits at Date.MinValue
        ''' instead of being empty.
        ''' </summary>
        Private dateDebField As Date
        
        ''' <summary>
        ''' XmlSerializer pairs this flag with DateDeb by its name. DateDeb is written only while
        ''' the flag is True, and reading sets it to True only when a DateDeb element was present.
        ''' </summary>
        Private dateDebFieldSpecified As Boolean
        
        ''' <summary>
        ''' End date, with the same value-type default as the start date.
        ''' </summary>
        Private dateFinField As Date
        
        ''' <summary>
        ''' Controls whether DateFin is written, following the same Specified pairing as the start
        ''' date.
        ''' </summary>
        Private dateFinFieldSpecified As Boolean
        
        '''<remarks/>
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
                ' DataType "date" makes the serializer write and read only year, month and day;
                ' any time of day stored here is dropped on write.
                Return Me.dateDebField
            End Get
            Set
                ' Assigning DateDeb does not set DateDebSpecified. A caller who sets only the date
                ' gets no DateDeb element in the output, so both must be set.
                Me.dateDebField = value
                Me.RaisePropertyChanged("DateDeb")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateDebSpecified() As Boolean
            Get
                ' Because of XmlIgnore the flag never appears in the XML itself; it only steers
                ' whether DateDeb is emitted.
                Return Me.dateDebFieldSpecified
            End Get
            Set
                ' Turning the flag off later removes DateDeb from the next write without clearing
                ' the stored date, which stays readable through the property.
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
                ' After a read with no DateFin element, DateFin stays at Date.MinValue and
                ' DateFinSpecified stays False, so callers should test the flag before trusting
                ' the date.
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
                ' Raised under its own name, so a binding on DateFinSpecified updates separately
                ' from one on DateFin.
                Me.dateFinFieldSpecified = value
                Me.RaisePropertyChanged("DateFinSpecified")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class Matricule
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' First of three string parts kept apart and written in order NumIdentifiant, Cle,
        ''' TypeMatricule; none of them is checked for length or digits.
        ''' </summary>
        Private numIdentifiantField As String
        
        ''' <summary>
        ''' Kept as its own element next to the number rather than joined to it, so a caller that
        ''' needs the two together must concatenate them.
        ''' </summary>
        Private cleField As String
        
        ''' <summary>
        ''' Plain text; nothing here limits it to a fixed list of values.
        ''' </summary>
        Private typeMatriculeField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NumIdentifiant() As String
            Get
                Return Me.numIdentifiantField
            End Get
            Set
                ' Changing the number does not clear or recompute Cle, so the two can disagree
                ' until the caller updates both.
                Me.numIdentifiantField = value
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class TraitsDIdentite
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' First of six string traits written in the fixed order NomNaissance, Prenom, ListePrenom,
        ''' Sexe, DateNaissance, LieuNaissance.
        ''' </summary>
        Private nomNaissanceField As String
        
        Private prenomField As String
        
        ''' <summary>
        ''' A single string, not a collection; any separator between several first names is whatever
        ''' the caller puts in the text.
        ''' </summary>
        Private listePrenomField As String
        
        Private sexeField As String
        
        ''' <summary>
        ''' Birth date as raw text. Unlike the dates in IdentifiantNationalSante it is never parsed,
        ''' so its format passes through unchanged.
        ''' </summary>
        Private dateNaissanceField As String
        
        ''' <summary>
        ''' Last element in the sequence; a null here just omits it.
        ''' </summary>
        Private lieuNaissanceField As String
        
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
                ' No check ties Sexe to particular codes; any string is stored and serialized.
                Me.sexeField = value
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class CarteVitaleIndividuType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The only child of CarteVitaleIndividuType. The wrapper adds one element level around
        ''' IdentiteAMO in the XML.
        ''' </summary>
        Private identiteAMOField As IdentiteAMOType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdentiteAMO() As IdentiteAMOType
            Get
                Return Me.identiteAMOField
            End Get
            Set
                Me.identiteAMOField = value
                ' Raised on the wrapper only, so listeners on the wrapper are not told about edits
                ' inside the IdentiteAMOType object.
                Me.RaisePropertyChanged("IdentiteAMO")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class IdentiteAMOType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' First of seven children written in the order NomFamille, NomUsage, Prenom, Qualite,
        ''' DateNaissance, NIRCertifie, ContratAMO.
        ''' </summary>
        Private nomFamilleField As String
        
        Private nomUsageField As String
        
        Private prenomField As String
        
        ''' <summary>
        ''' Kept as a String although it is mapped to xs:integer, which is how XmlSerializer
        ''' represents that schema type; the text is carried rather than a .NET number.
        ''' </summary>
        Private qualiteField As String
        
        ''' <summary>
        ''' A structured DateNaissanceType with a rang attribute, unlike the plain text birth date
        ''' in TraitsDIdentite, so the two identities store birth data differently.
        ''' </summary>
        Private dateNaissanceField As DateNaissanceType
        
        ''' <summary>
        ''' NIRType and ContratAMOType are only stored and serialized here; their content is defined
        ''' by those classes.
        ''' </summary>
        Private nIRCertifieField As NIRType
        
        Private contratAMOField As ContratAMOType
        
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
                ' The setter accepts any string. Only text that reads as an xs:integer fits the
                ' declared DataType, so callers should keep to digits.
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
                ' Replacing NIRCertifie swaps the whole object reference; the previous instance is
                ' not modified.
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
                ' ContratAMO is the last element written, after NIRCertifie, because of its Order
                ' 6.
                Me.RaisePropertyChanged("ContratAMO")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Partial Public Class DateNaissanceType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as a rang attribute on the owning element, mapped to xs:integer yet stored as
        ''' text like Qualite.
        ''' </summary>
        Private rangField As String
        
        ''' <summary>
        ''' Becomes the element's own text content. With rang "1" and Value "X", a DateNaissance
        ''' property of this type is written as a DateNaissance element carrying rang="1" and X as
        ''' its text.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>  _
        Public Property rang() As String
            Get
                ' Reading returns the text exactly as received; no conversion to a number happens
                ' in this class.
                Return Me.rangField
            End Get
            Set
                Me.rangField = value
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
                ' The parameter named value and the property named Value differ only in case. VB
                ' resolves the bare name inside the setter to the parameter, so this line stores
                ' the incoming text.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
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
End Namespace
