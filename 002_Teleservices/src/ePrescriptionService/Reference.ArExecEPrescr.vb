' Maps three XML namespaces, urn:ir:ar_execeprescr, urn:ir:ar_conseprescr and urn:ir:execeprescr,
' onto classes that XmlSerializer reads and writes. AREXECEPRESCR and SE_ARCONSEPRESCR are the
' outer shapes, and the smaller classes here nest inside them or inside each other. Each class
' keeps its values in private fields behind public properties. Every setter first stores the value
' and then raises PropertyChanged with the property's own name, so bound views see each change.
' The Order values on the XmlElement attributes fix the sequence of child elements, and the paired
' HorodatageSpecified flags decide whether a timestamp is written at all. No member here checks or
' converts what it stores.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ePrescriptionService
    
    ''' <summary>
    ''' Holds the content of AREXECEPRESCR.FACTURE: Numero first, then FACTUREENVELOPPETECHNIQUE.
    ''' The namespace set on the type also applies to its child elements. Incoming elements in any
    ''' other namespace do not match, and XmlSerializer skips unmatched elements instead of failing,
    ''' so those properties stay Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:ar_execeprescr")>  _
    Public Class FACTURE_SE_AREXECEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Numero of Nothing is left out of the output rather than written as an empty element,
        ''' because the XmlElement attribute does not set IsNullable.
        ''' </summary>
        Private numeroField As String
        
        Private fACTUREENVELOPPETECHNIQUEField As FACTUREENVELOPPETECHNIQUE_SE_AREXECEPRESCR
        
        ''' <summary>
        ''' Order values set the exact child sequence for both writing and reading. Once one element
        ''' member of a class has an Order, every other serialized element member needs one too, or
        ''' XmlSerializer rejects the type when it builds its serializer.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                ' The value is stored before the event is raised, so a handler that reads Numero
                ' sees the new value.
                Me.numeroField = value
                ' The event fires even when the new value equals the old one. XmlSerializer also
                ' sets properties through these setters while reading, so deserializing raises one
                ' event per element found.
                Me.RaisePropertyChanged("Numero")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property FACTUREENVELOPPETECHNIQUE() As FACTUREENVELOPPETECHNIQUE_SE_AREXECEPRESCR
            Get
                Return Me.fACTUREENVELOPPETECHNIQUEField
            End Get
            Set
                Me.fACTUREENVELOPPETECHNIQUEField = value
                Me.RaisePropertyChanged("FACTUREENVELOPPETECHNIQUE")
            End Set
        End Property
        
        ''' <summary>
        ''' In Visual Basic, RaiseEvent does nothing when no handler is attached, so objects that
        ''' are never bound pay almost nothing for the notifications.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This method is Protected so a derived class can report changes to its own properties.
        ''' The name passed must match the property name exactly, as the setters here do, or
        ''' bindings keyed on that name will not refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the content of AREXECEPRESCR.PRESCRIPTION, which is a single Numero element in
    ''' urn:ir:ar_execeprescr.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:ar_execeprescr")>  _
    Public Class PRESCRIPTION_SE_AREXECEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private numeroField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                ' This setter follows the same store-then-notify order as
                ' FACTURE_SE_AREXECEPRESCR.Numero, with its own separate event.
                Me.numeroField = value
                Me.RaisePropertyChanged("Numero")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This outer shape is written as Horodatage, PRESCRIPTION, FACTURE, EXECUTANT, then zero or
    ''' more ERREUR elements, in that order. Every child is optional on output: a Nothing reference,
    ''' or HorodatageSpecified set to False, drops the element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:ar_execeprescr")>  _
    Public Class AREXECEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Date is a value type and cannot be Nothing, so presence is tracked separately by
        ''' horodatageFieldSpecified.
        ''' </summary>
        Private horodatageField As Date
        
        ''' <summary>
        ''' This flag starts as False. Assigning Horodatage alone does not change it, so the caller
        ''' must also set HorodatageSpecified to True before the timestamp is written.
        ''' </summary>
        Private horodatageFieldSpecified As Boolean
        
        Private pRESCRIPTIONField As PRESCRIPTION_SE_AREXECEPRESCR
        
        Private fACTUREField As FACTURE_SE_AREXECEPRESCR
        
        Private eXECUTANTField As EXECUTANT_SE_AREXECEPRESCR
        
        Private eRREURField() As ERREUR_SE_AREXECEPRESCR
        
        ''' <summary>
        ''' XmlSerializer writes a Date as xs:dateTime, and the Kind decides the suffix. A Utc value
        ''' ends in Z, a Local value carries the machine's offset, and an Unspecified value has no
        ''' zone.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Horodatage() As Date
            Get
                Return Me.horodatageField
            End Get
            Set
                Me.horodatageField = value
                Me.RaisePropertyChanged("Horodatage")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag from becoming an element of its own. XmlSerializer pairs any
        ''' member named with the Specified suffix to Horodatage. On write, False omits the
        ''' Horodatage element; on read, the flag is set to True only when that element is present.
        ''' For example, if Horodatage is set but this flag stays False, the output has no
        ''' Horodatage element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property HorodatageSpecified() As Boolean
            Get
                Return Me.horodatageFieldSpecified
            End Get
            Set
                Me.horodatageFieldSpecified = value
                Me.RaisePropertyChanged("HorodatageSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property PRESCRIPTION() As PRESCRIPTION_SE_AREXECEPRESCR
            Get
                Return Me.pRESCRIPTIONField
            End Get
            Set
                Me.pRESCRIPTIONField = value
                Me.RaisePropertyChanged("PRESCRIPTION")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property FACTURE() As FACTURE_SE_AREXECEPRESCR
            Get
                Return Me.fACTUREField
            End Get
            Set
                Me.fACTUREField = value
                Me.RaisePropertyChanged("FACTURE")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property EXECUTANT() As EXECUTANT_SE_AREXECEPRESCR
            Get
                Return Me.eXECUTANTField
            End Get
            Set
                Me.eXECUTANTField = value
                Me.RaisePropertyChanged("EXECUTANT")
            End Set
        End Property
        
        ''' <summary>
        ''' Naming the XmlElement on an array property makes each item a sibling ERREUR element with
        ''' no wrapper element. For example, two items produce two ERREUR elements after EXECUTANT.
        ''' Nothing or an empty array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ERREUR", Order:=4)>  _
        Public Property ERREUR() As ERREUR_SE_AREXECEPRESCR()
            Get
                Return Me.eRREURField
            End Get
            Set
                ' Only replacing the whole array raises PropertyChanged. Changing an item inside
                ' the array that is already stored sends no notification.
                Me.eRREURField = value
                Me.RaisePropertyChanged("ERREUR")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This outer shape is in urn:ir:ar_conseprescr. It has the same Horodatage,
    ''' HorodatageSpecified and ERREUR layout as AREXECEPRESCR and reuses that class's EXECUTANT and
    ''' ERREUR types. Its second and third elements are INFOPRESCRIPTION and INFOEXECUTION instead
    ''' of PRESCRIPTION and FACTURE.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:ar_conseprescr")>  _
    Public Class SE_ARCONSEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private horodatageField As Date
        
        ''' <summary>
        ''' The same Specified pairing applies here: Horodatage is written only while this flag is
        ''' True.
        ''' </summary>
        Private horodatageFieldSpecified As Boolean
        
        Private iNFOPRESCRIPTIONField As INFOPRESCRIPTION_SE_ARCONSEPRESCR
        
        ''' <summary>
        ''' The element is named INFOEXECUTION, while its type name carries an extra INF_EXEC
        ''' suffix. Only the property name, not the type name, decides the element name.
        ''' </summary>
        Private iNFOEXECUTIONField As INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC
        
        Private eXECUTANTField As EXECUTANT_SE_AREXECEPRESCR
        
        Private eRREURField() As ERREUR_SE_AREXECEPRESCR
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Horodatage() As Date
            Get
                Return Me.horodatageField
            End Get
            Set
                Me.horodatageField = value
                Me.RaisePropertyChanged("Horodatage")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer recognises this property by its name, so renaming it or Horodatage breaks
        ''' the pairing and the timestamp is always written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property HorodatageSpecified() As Boolean
            Get
                Return Me.horodatageFieldSpecified
            End Get
            Set
                Me.horodatageFieldSpecified = value
                Me.RaisePropertyChanged("HorodatageSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property INFOPRESCRIPTION() As INFOPRESCRIPTION_SE_ARCONSEPRESCR
            Get
                Return Me.iNFOPRESCRIPTIONField
            End Get
            Set
                Me.iNFOPRESCRIPTIONField = value
                Me.RaisePropertyChanged("INFOPRESCRIPTION")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property INFOEXECUTION() As INFOEXECUTION_SE_ARCONSEPRESCR_INF_EXEC
            Get
                Return Me.iNFOEXECUTIONField
            End Get
            Set
                Me.iNFOEXECUTIONField = value
                Me.RaisePropertyChanged("INFOEXECUTION")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property EXECUTANT() As EXECUTANT_SE_AREXECEPRESCR
            Get
                Return Me.eXECUTANTField
            End Get
            Set
                Me.eXECUTANTField = value
                Me.RaisePropertyChanged("EXECUTANT")
            End Set
        End Property
        
        ''' <summary>
        ''' ERREUR items repeat as bare ERREUR siblings, exactly as in AREXECEPRESCR, so code that
        ''' reads errors can treat both outer shapes the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ERREUR", Order:=4)>  _
        Public Property ERREUR() As ERREUR_SE_AREXECEPRESCR()
            Get
                Return Me.eRREURField
            End Get
            Set
                Me.eRREURField = value
                Me.RaisePropertyChanged("ERREUR")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class declares its own PropertyChanged event. A handler on this object does not
        ''' hear changes made inside nested objects such as INFOPRESCRIPTION.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds an EXECUTANT in urn:ir:execeprescr. The elements are written in this order:
    ''' IdentifiantRPPS, IdentifiantRPPSSecondaire, Specialite, Nom, Prenom, Identifiant, then zero
    ''' or more STS elements. Each string that is Nothing is omitted, so any subset of these
    ''' elements may appear.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:execeprescr")>  _
    Public Class EXECUTANT_SE_EXECEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identifiantRPPSField As String
        
        Private identifiantRPPSSecondaireField As String
        
        Private specialiteField As String
        
        Private nomField As String
        
        Private prenomField As String
        
        ''' <summary>
        ''' Unlike the plain strings above, Identifiant is a nested object that carries an R
        ''' attribute alongside its text.
        ''' </summary>
        Private identifiantField As IdentiteString_EXECUTANT_SE_EXECEPRESCR
        
        ''' <summary>
        ''' Each STS item becomes its own STS element after Identifiant. No wrapper element is
        ''' written, and no element is written when the array is Nothing.
        ''' </summary>
        Private sTSField() As STS_SE_EXECEPRESCR
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IdentifiantRPPS() As String
            Get
                Return Me.identifiantRPPSField
            End Get
            Set
                Me.identifiantRPPSField = value
                Me.RaisePropertyChanged("IdentifiantRPPS")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property IdentifiantRPPSSecondaire() As String
            Get
                Return Me.identifiantRPPSSecondaireField
            End Get
            Set
                Me.identifiantRPPSSecondaireField = value
                Me.RaisePropertyChanged("IdentifiantRPPSSecondaire")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Specialite() As String
            Get
                Return Me.specialiteField
            End Get
            Set
                Me.specialiteField = value
                Me.RaisePropertyChanged("Specialite")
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property Prenom() As String
            Get
                Return Me.prenomField
            End Get
            Set
                Me.prenomField = value
                Me.RaisePropertyChanged("Prenom")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 5 places Identifiant after Prenom. Inserting a new element between them requires
        ''' renumbering the later Order values.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Identifiant() As IdentiteString_EXECUTANT_SE_EXECEPRESCR
            Get
                Return Me.identifiantField
            End Get
            Set
                Me.identifiantField = value
                Me.RaisePropertyChanged("Identifiant")
            End Set
        End Property
        
        ''' <summary>
        ''' Order:=6 keeps every STS element last, after all the single-valued elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("STS", Order:=6)>  _
        Public Property STS() As STS_SE_EXECEPRESCR()
            Get
                Return Me.sTSField
            End Get
            Set
                Me.sTSField = value
                Me.RaisePropertyChanged("STS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Puts R on an XML attribute and Value in the element's text. For example, R "A" and Value
    ''' "123" produce &lt;Identifiant R="A"&gt;123&lt;/Identifiant&gt;. An R of Nothing leaves the
    ''' attribute out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:execeprescr")>  _
    Public Class IdentiteString_EXECUTANT_SE_EXECEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private rField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' XmlAttribute without a namespace writes R as an unqualified attribute, so only its local
        ''' name has to match when reading.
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
        
        ''' <summary>
        ''' With XmlText, Value is the whole text content of the element, and the class cannot also
        ''' hold child elements.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' Inside this setter, value is the setter's implicit parameter, not the Value
                ' property, so no recursion happens.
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
    ''' Holds the content of one STS item, which is a single Identifiant element in
    ''' urn:ir:execeprescr.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:execeprescr")>  _
    Public Class STS_SE_EXECEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This field is typed as IdentiteString_STS_SE_EXECEPRESCR, not the EXECUTANT variant. An
        ''' instance of one of those classes cannot be assigned where the other is expected.
        ''' </summary>
        Private identifiantField As IdentiteString_STS_SE_EXECEPRESCR
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Identifiant() As IdentiteString_STS_SE_EXECEPRESCR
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This class has the same R-attribute and text shape as
    ''' IdentiteString_EXECUTANT_SE_EXECEPRESCR, but it is a separate type. Changing the XML form of
    ''' one does not change the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:execeprescr")>  _
    Public Class IdentiteString_STS_SE_EXECEPRESCR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private rField As String
        
        Private valueField As String
        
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
        
        ''' <summary>
        ''' As in the EXECUTANT variant, the element text maps directly to Value. Surrounding
        ''' whitespace is kept as read, because nothing here trims it.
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
        
        ''' <summary>
        ''' This method follows the same notification path as the other classes, so any binding code
        ''' written for one of these types works unchanged for the rest.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
