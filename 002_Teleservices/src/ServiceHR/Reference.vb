' Defines the XML-serializable object tree for one CURMED record. A CURMED root holds a date, a
' Simple_Code function, repeated Completude periods, a Couverture chain (Assureur, then Pmorale,
' then RaisonSociale) and repeated ContexteMA entries, each with its own nested children.
' XmlSerializer reads and writes these classes through their public properties: the Order values
' fix the sequence of child elements, and the XmlAttribute and XmlText markers choose how scalar
' values appear. Every property setter stores the new value first and then raises PropertyChanged
' with the property's own name, so bound views see the value that is already stored. Each class
' keeps its own event, and no state is shared between instances.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports Teleservices.ServiceHR

Namespace ServiceHR
    
    ''' <summary>
    ''' Root of the tree. Because it is marked AnonymousType, its schema type is defined inline
    ''' under the element rather than as a reusable named type; all classes here share the same XML
    ''' namespace, so a serializer expects child elements in that namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMED
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Date field defaults to 0001-01-01. It has no Specified companion, so the Date element
        ''' is written even when it was never assigned.
        ''' </summary>
        Private dateField As Date
        
        Private fonctionField As Simple_Code
        
        Private completudeField() As CURMEDCompletude
        
        Private couvertureField As CURMEDCouverture
        
        Private contexteMAField() As CURMEDContexteMA
        
        Private pGMD_VersionField As String
        
        Private pGMD_ProfilField As String
        
        Private profil_VersionField As String
        
        Private contratEchangeField As String
        
        ''' <summary>
        ''' These three values equal the DefaultValue attributes on the matching properties.
        ''' XmlSerializer omits an attribute whose value equals its declared default, so a freshly
        ''' built CURMED is written without PGMD_Version, PGMD_Profil or Profil_Version. When a
        ''' document lacks them, deserialization still yields these values because the serializer
        ''' runs this constructor first. The literal here and the DefaultValue attribute must change
        ''' together, or the attribute will be written when it should be left out, or the other way
        ''' round.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.pGMD_VersionField = "8.3"
            Me.pGMD_ProfilField = "WPSRPT"
            Me.profil_VersionField = "2.3"
        End Sub
        
        ''' <summary>
        ''' DataType "date" writes only the yyyy-MM-dd part, so any time of day on the value is
        ''' dropped. The brackets are needed because Date is a Visual Basic keyword. With Order 0
        ''' this element comes first inside CURMED.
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
        
        ''' <summary>
        ''' A Nothing value makes the serializer skip the Fonction element entirely. A set value is
        ''' written through the Simple_Code layout of attributes plus text content.
        ''' </summary>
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
        
        ''' <summary>
        ''' The XmlElement name on an array property makes each item a separate sibling Completude
        ''' element with no wrapping element. For example, two items give two consecutive Completude
        ''' elements, and Nothing or an empty array gives none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Completude", Order:=2)>  _
        Public Property Completude() As CURMEDCompletude()
            Get
                Return Me.completudeField
            End Get
            Set
                Me.completudeField = value
                Me.RaisePropertyChanged("Completude")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3 places Couverture after every Completude element and before any ContexteMA
        ''' element. A Nothing value is left out of the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Couverture() As CURMEDCouverture
            Get
                Return Me.couvertureField
            End Get
            Set
                Me.couvertureField = value
                Me.RaisePropertyChanged("Couverture")
            End Set
        End Property
        
        ''' <summary>
        ''' Works the same way as Completude: each array item becomes one ContexteMA sibling
        ''' element, and these elements come last (Order 4) among CURMED's children.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ContexteMA", Order:=4)>  _
        Public Property ContexteMA() As CURMEDContexteMA()
            Get
                Return Me.contexteMAField
            End Get
            Set
                Me.contexteMAField = value
                Me.RaisePropertyChanged("ContexteMA")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an XML attribute on the CURMED element. With the default "8.3" the attribute
        ''' is left out. Setting "8.4" makes it appear as PGMD_Version="8.4".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute("8.3")>  _
        Public Property PGMD_Version() As String
            Get
                Return Me.pGMD_VersionField
            End Get
            Set
                Me.pGMD_VersionField = value
                Me.RaisePropertyChanged("PGMD_Version")
            End Set
        End Property
        
        ''' <summary>
        ''' Follows the same default rule as PGMD_Version: only a value other than "WPSRPT" is
        ''' written out.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute("WPSRPT")>  _
        Public Property PGMD_Profil() As String
            Get
                Return Me.pGMD_ProfilField
            End Get
            Set
                Me.pGMD_ProfilField = value
                Me.RaisePropertyChanged("PGMD_Profil")
            End Set
        End Property
        
        ''' <summary>
        ''' Follows the same default rule: the attribute appears only when its value differs from
        ''' "2.3".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute("2.3")>  _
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
        ''' ContratEchange has no DefaultValue and no constructor value. It starts as Nothing, and
        ''' the attribute is written only once a string has been assigned.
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
        
        ''' <summary>
        ''' Raised by every setter in this class. No equality check is made, so assigning the same
        ''' value again still fires the event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters can run during
        ''' deserialization without any subscriber. The method is Protected, so a subclass can raise
        ''' notifications for its own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A named, reusable schema type, unlike the anonymous classes here. It serves both
    ''' CURMED.Fonction and CURMEDContexteMA.Nature, so a change to it affects both elements. It
    ''' carries four optional attributes and a text value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class Simple_Code
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private aField As String
        
        Private lField As String
        
        Private vField As String
        
        Private qField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' A, L, V and Q are each written as an attribute of the same name, and only when they are
        ''' not Nothing.
        ''' </summary>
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
        
        ''' <summary>
        ''' XmlText makes this the element's text content rather than a child element. For example,
        ''' A set to "x" and Value set to "y" on the Fonction property gives a Fonction element with
        ''' attribute A="x" and text y.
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
    ''' One Completude period, holding two optional dates and a Q attribute. Because Date is a value
    ''' type, whether each date is written depends on a Specified flag instead of a Nothing check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDCompletude
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private debutField As Date
        
        ''' <summary>
        ''' A companion flag for debutField. XmlSerializer pairs any property named XxxSpecified
        ''' with property Xxx to decide whether Xxx is written.
        ''' </summary>
        Private debutFieldSpecified As Boolean
        
        Private finField As Date
        
        Private finFieldSpecified As Boolean
        
        Private qField As String
        
        ''' <summary>
        ''' Setting Debut does not set DebutSpecified. Both must be assigned, or the date is
        ''' silently dropped on output: Debut set to 2020-01-01 with DebutSpecified False writes no
        ''' Debut element.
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
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. On deserialization the serializer sets
        ''' it to True when a Debut element is present and leaves it False when the element is
        ''' absent.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DebutSpecified() As Boolean
            Get
                Return Me.debutFieldSpecified
            End Get
            Set
                Me.debutFieldSpecified = value
                Me.RaisePropertyChanged("DebutSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Written after Debut (Order 1) and, like Debut, only when FinSpecified is True. Only the
        ''' date part is kept.
        ''' </summary>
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
        
        ''' <summary>
        ''' Plays the same role for Fin as DebutSpecified does for Debut. It must be set to True by
        ''' hand whenever Fin should be written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FinSpecified() As Boolean
            Get
                Return Me.finFieldSpecified
            End Get
            Set
                Me.finFieldSpecified = value
                Me.RaisePropertyChanged("FinSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' An optional attribute on each Completude element, left out when it is Nothing.
        ''' </summary>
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
    
    ''' <summary>
    ''' Couverture exists only to wrap an optional Assureur element. With Assureur set to Nothing,
    ''' an empty Couverture element is written whenever Couverture itself is set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDCouverture
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private assureurField As CURMEDCouvertureAssureur
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Assureur() As CURMEDCouvertureAssureur
            Get
                Return Me.assureurField
            End Get
            Set
                Me.assureurField = value
                Me.RaisePropertyChanged("Assureur")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps the optional Pmorale element. Together with the classes above and below, the path from
    ''' CURMED to the text is Couverture, then Assureur, then Pmorale, then RaisonSociale.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDCouvertureAssureur
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private pmoraleField As CURMEDCouvertureAssureurPmorale
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Pmorale() As CURMEDCouvertureAssureurPmorale
            Get
                Return Me.pmoraleField
            End Get
            Set
                Me.pmoraleField = value
                Me.RaisePropertyChanged("Pmorale")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The end of the Couverture chain. It holds a single string element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDCouvertureAssureurPmorale
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as a child element, not an attribute, and left out when Nothing.
        ''' </summary>
        Private raisonSocialeField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property RaisonSociale() As String
            Get
                Return Me.raisonSocialeField
            End Get
            Set
                Me.raisonSocialeField = value
                Me.RaisePropertyChanged("RaisonSociale")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One ContexteMA entry. Its five children are written in declared Order: Nature,
    ''' Hospitalisation, ArretDeTravail, ServiceFacture, then the repeated Execution elements. Any
    ''' child left as Nothing is skipped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMA
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Reuses Simple_Code, so Nature has the same attribute and text layout as CURMED.Fonction.
        ''' </summary>
        Private natureField As Simple_Code
        
        Private hospitalisationField As CURMEDContexteMAHospitalisation
        
        Private arretDeTravailField As CURMEDContexteMAArretDeTravail
        
        Private serviceFactureField As CURMEDContexteMAServiceFacture
        
        ''' <summary>
        ''' An array field. Each item is written as its own Execution element after ServiceFacture,
        ''' and a Nothing array writes none.
        ''' </summary>
        Private executionField() As CURMEDContexteMAExecution
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nature() As Simple_Code
            Get
                Return Me.natureField
            End Get
            Set
                Me.natureField = value
                Me.RaisePropertyChanged("Nature")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Hospitalisation() As CURMEDContexteMAHospitalisation
            Get
                Return Me.hospitalisationField
            End Get
            Set
                Me.hospitalisationField = value
                Me.RaisePropertyChanged("Hospitalisation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ArretDeTravail() As CURMEDContexteMAArretDeTravail
            Get
                Return Me.arretDeTravailField
            End Get
            Set
                Me.arretDeTravailField = value
                Me.RaisePropertyChanged("ArretDeTravail")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property ServiceFacture() As CURMEDContexteMAServiceFacture
            Get
                Return Me.serviceFactureField
            End Get
            Set
                Me.serviceFactureField = value
                Me.RaisePropertyChanged("ServiceFacture")
            End Set
        End Property
        
        ''' <summary>
        ''' The explicit element name "Execution" serializes the array flat, with no wrapper, like
        ''' CURMED.Completude.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Execution", Order:=4)>  _
        Public Property Execution() As CURMEDContexteMAExecution()
            Get
                Return Me.executionField
            End Get
            Set
                Me.executionField = value
                Me.RaisePropertyChanged("Execution")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Unlike CURMEDCompletude, these dates have no Specified flags. Both Debut and Fin are always
    ''' written once a Hospitalisation object exists, and an unassigned date comes out as
    ''' 0001-01-01.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAHospitalisation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private debutField As Date
        
        Private finField As Date
        
        ''' <summary>
        ''' Only the date part is serialized. This element always comes before Fin.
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds two always-written dates, as in Hospitalisation, plus an optional ReprisedActivite
    ''' child.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAArretDeTravail
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Like every Date field here without a Specified flag, debutField defaults to 0001-01-01,
        ''' and that value is written if it is never assigned.
        ''' </summary>
        Private debutField As Date
        
        Private finField As Date
        
        Private reprisedActiviteField As CURMEDContexteMAArretDeTravailReprisedActivite
        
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
        
        ''' <summary>
        ''' Comes after Fin (Order 2). It is skipped when Nothing, so only an assigned object
        ''' produces the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ReprisedActivite() As CURMEDContexteMAArretDeTravailReprisedActivite
            Get
                Return Me.reprisedActiviteField
            End Get
            Set
                Me.reprisedActiviteField = value
                Me.RaisePropertyChanged("ReprisedActivite")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Follows the same pattern as the other classes: setters call this after storing the
        ''' value, and nothing happens when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
