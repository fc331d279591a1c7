' Defines XML-serializable data classes for a billed service detail, its delivered items, a
' performer's professional attribute, a card holder's identity and national characteristics, and a
' birth value. Each property keeps its value in a private backing field, and each setter stores
' the new value and then raises PropertyChanged with the property's own name, with no validation
' or equality check. The classes nest to form the document tree: type_donnees_CPS holds a
' type_porteur, which holds a type_caracteristiquesNationales, which holds a
' type_identifiantNational derived from type_identifiant. XmlSerializer reads the Order,
' XmlElement, XmlAttribute and XmlText markers to decide which values become child elements,
' attributes or text content, and in what sequence child elements appear.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace ServiceHR
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class CURMEDContexteMAExecutionPrestationFactureeDetailDePrestation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the delivered items as an array. Null means no Delivre elements are written, and
        ''' an empty array writes none either.
        ''' </summary>
        Private delivreField() As CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre
        
        ''' <summary>
        ''' Decimal starts at 0 and has no Specified companion flag, so a Quantite element is
        ''' written even when no quantity was set.
        ''' </summary>
        Private quantiteField As Decimal
        
        ''' <summary>
        ''' XmlElement on an array property with no wrapper attribute makes each item a repeated
        ''' sibling Delivre element directly under this element, not a nested list element. Order 0
        ''' places them before Quantite. Once one member of a type uses Order, XmlSerializer
        ''' requires every serialized element member of that type to use it too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Delivre", Order:=0)>  _
        Public Property Delivre() As CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre()
            Get
                Return Me.delivreField
            End Get
            Set
                ' Stores the array reference as given. Later edits to items inside the array do
                ' not raise PropertyChanged here; only replacing the whole array does.
                Me.delivreField = value
                ' The event fires on every assignment, even when the same array is assigned again,
                ' because the setter does not compare the old and new values.
                Me.RaisePropertyChanged("Delivre")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 puts Quantite after all Delivre elements. Reading XML with these elements in a
        ''' different sequence can fail or drop values.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Quantite() As Decimal
            Get
                Return Me.quantiteField
            End Get
            Set
                Me.quantiteField = value
                Me.RaisePropertyChanged("Quantite")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners attached here are notified by each setter in this class. Binding code depends
        ''' on the name passed matching the property name exactly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so subclasses can raise the same event from their own setters. VB's RaiseEvent
        ''' does nothing when no handler is attached, so no null check is needed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Code and Libelle are written as child elements, in that order. A, L, V and Q are written
        ''' as attributes of the Delivre element.
        ''' </summary>
        Private codeField As String
        
        Private libelleField As String
        
        Private aField As String
        
        Private lField As String
        
        Private vField As String
        
        Private qField As String
        
        ''' <summary>
        ''' A null string element is left out of the output rather than written empty. An empty
        ''' string still produces an empty Code element.
        ''' </summary>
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
        
        ''' <summary>
        ''' Order 1 keeps Libelle after Code, matching the sequence the XML shape expects.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Libelle() As String
            Get
                Return Me.libelleField
            End Get
            Set
                Me.libelleField = value
                Me.RaisePropertyChanged("Libelle")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAttribute with no name uses the property name, so this value appears as attribute A.
        ''' A null value omits the attribute, while an empty string writes it with no content.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property A() As String
            Get
                Return Me.aField
            End Get
            Set
                ' The value is stored unchecked; any string, including one that does not fit the
                ' expected format, is accepted and serialized as is.
                Me.aField = value
                Me.RaisePropertyChanged("A")
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as attribute L under the same null and empty rules as A.
        ''' </summary>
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
        
        ''' <summary>
        ''' Serialized as attribute V; the setter, like the others here, accepts null.
        ''' </summary>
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
        
        ''' <summary>
        ''' Serialized as attribute Q. The type is String, so any numeric meaning is up to the
        ''' caller to parse.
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
        
        ''' <summary>
        ''' Same pattern as in the detail class: raised by each setter with its property name, and
        ''' harmless when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Partial Public Class CURMEDContexteMAExecutionExecutant
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A single optional child. Null omits the AttributProf element entirely.
        ''' </summary>
        Private attributProfField As CURMEDContexteMAExecutionExecutantAttributProf
        
        ''' <summary>
        ''' Order 0 is the only element position here, but it still has to be declared because the
        ''' type uses explicit ordering.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property AttributProf() As CURMEDContexteMAExecutionExecutantAttributProf
            Get
                Return Me.attributProfField
            End Get
            Set
                Me.attributProfField = value
                Me.RaisePropertyChanged("AttributProf")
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
    Partial Public Class CURMEDContexteMAExecutionExecutantAttributProf
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same field layout as the Delivre type: two child-element strings followed by four
        ''' attribute strings. The two classes are separate anonymous types, though, so one cannot
        ''' be assigned where the other is expected.
        ''' </summary>
        Private codeField As String
        
        Private libelleField As String
        
        Private aField As String
        
        Private lField As String
        
        Private vField As String
        
        Private qField As String
        
        ''' <summary>
        ''' Code precedes Libelle in the output; swapping the Order values would change the element
        ''' sequence written.
        ''' </summary>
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Libelle() As String
            Get
                Return Me.libelleField
            End Get
            Set
                Me.libelleField = value
                Me.RaisePropertyChanged("Libelle")
            End Set
        End Property
        
        ''' <summary>
        ''' Attribute A on the AttributProf element, omitted when null.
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
        
        ''' <summary>
        ''' Attribute L, written as given with no trimming or checks.
        ''' </summary>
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
        
        ''' <summary>
        ''' Attribute V, stored and serialized unchanged.
        ''' </summary>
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
        
        ''' <summary>
        ''' Attribute Q, kept as text like the other three attributes.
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
        
        ''' <summary>
        ''' Notifies listeners with the changed property's name after the new value is already
        ''' stored, so handlers read the updated value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(type_identifiantNational)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(type_identifiantType)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Partial Public Class type_identifiant
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' cle is written as an attribute on the identifier element. Value provides the element's
        ''' text content, giving a shape like an element with a cle attribute wrapping the
        ''' identifier text.
        ''' </summary>
        Private cleField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' XmlInclude on this class lets the serializer recognize the two derived types when a
        ''' property declared as the base type holds one, writing an xsi:type marker to tell them
        ''' apart.
        ''' </summary>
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
        ''' XmlText makes Value the element's inner text. Because of that, this class and its
        ''' subclasses cannot also carry child elements; everything else must be attributes.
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
        ''' Protected so that type_identifiantNational and type_identifiantType can raise the base
        ''' event from their own type setters.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Partial Public Class type_identifiantNational
        Inherits type_identifiant
        
        ''' <summary>
        ''' Adds a type attribute on top of the base class's cle attribute and text value.
        ''' </summary>
        Private typeField As String
        
        ''' <summary>
        ''' The brackets allow Type, a reserved word in VB, to be used as the property name; the
        ''' serialized attribute is named type.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [type]() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                ' Calls the inherited helper, since the event is declared on the base class and
                ' cannot be raised directly from a subclass.
                Me.RaisePropertyChanged("type")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Partial Public Class type_identifiantType
        Inherits type_identifiant
        
        ''' <summary>
        ''' Same shape as type_identifiantNational, but a distinct type, so XML consumers can tell
        ''' the two apart through the type name.
        ''' </summary>
        Private typeField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [type]() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                ' Raises the base class event with the lowercase name, matching the property's
                ' declared casing.
                Me.RaisePropertyChanged("type")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Partial Public Class type_caracteristiquesNationales
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Typed as the national-identifier subclass, so the element carries cle, type and the text
        ''' value.
        ''' </summary>
        Private identifiantNationalField As type_identifiantNational
        
        ''' <summary>
        ''' typeCarteField is serialized only when typeCarteFieldSpecified is true, following the
        ''' XmlSerializer Specified-flag convention.
        ''' </summary>
        Private typeCarteField As type_carteCPS
        
        ''' <summary>
        ''' Companion flag for typeCarte. Setting typeCarte alone leaves this false, so the
        ''' attribute is omitted. For example, assigning a card type without also setting
        ''' typeCarteSpecified to True writes no typeCarte attribute. On reading, the serializer
        ''' sets this flag to true when the attribute is present.
        ''' </summary>
        Private typeCarteFieldSpecified As Boolean
        
        Private codeProfessionField As String
        
        Private codeMetierField As String
        
        Private codeSituationProfessionnelleField As String
        
        Private nomExerciceField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property identifiantNational() As type_identifiantNational
            Get
                Return Me.identifiantNationalField
            End Get
            Set
                Me.identifiantNationalField = value
                Me.RaisePropertyChanged("identifiantNational")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute only when typeCarteSpecified is true. Its setter does not touch
        ''' that flag, so callers must set both.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property typeCarte() As type_carteCPS
            Get
                Return Me.typeCarteField
            End Get
            Set
                Me.typeCarteField = value
                Me.RaisePropertyChanged("typeCarte")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; it only decides whether typeCarte is
        ''' written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property typeCarteSpecified() As Boolean
            Get
                Return Me.typeCarteFieldSpecified
            End Get
            Set
                Me.typeCarteFieldSpecified = value
                Me.RaisePropertyChanged("typeCarteSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' The professional code attributes are strings and are not checked against any code list
        ''' here.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeProfession() As String
            Get
                Return Me.codeProfessionField
            End Get
            Set
                Me.codeProfessionField = value
                Me.RaisePropertyChanged("codeProfession")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeMetier() As String
            Get
                Return Me.codeMetierField
            End Get
            Set
                Me.codeMetierField = value
                Me.RaisePropertyChanged("codeMetier")
            End Set
        End Property
        
        ''' <summary>
        ''' A null value leaves the attribute out; an empty string writes it with no content.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeSituationProfessionnelle() As String
            Get
                Return Me.codeSituationProfessionnelleField
            End Get
            Set
                Me.codeSituationProfessionnelleField = value
                Me.RaisePropertyChanged("codeSituationProfessionnelle")
            End Set
        End Property
        
        ''' <summary>
        ''' Like the other strings in this class, it is written as an attribute of the
        ''' characteristics element rather than as a child.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property nomExercice() As String
            Get
                Return Me.nomExerciceField
            End Get
            Set
                Me.nomExerciceField = value
                Me.RaisePropertyChanged("nomExercice")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Partial Public Class type_porteur
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The only child element of the holder. The three name values are attributes on the same
        ''' element.
        ''' </summary>
        Private caracteristiquesNationalesField As type_caracteristiquesNationales
        
        Private nomPatronymiqueField As String
        
        Private nomMaritalField As String
        
        Private prenomUsuelField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property caracteristiquesNationales() As type_caracteristiquesNationales
            Get
                Return Me.caracteristiquesNationalesField
            End Get
            Set
                Me.caracteristiquesNationalesField = value
                Me.RaisePropertyChanged("caracteristiquesNationales")
            End Set
        End Property
        
        ''' <summary>
        ''' Name attributes are independent strings. Any of them can be null, which omits that
        ''' attribute without affecting the others.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property nomPatronymique() As String
            Get
                Return Me.nomPatronymiqueField
            End Get
            Set
                Me.nomPatronymiqueField = value
                Me.RaisePropertyChanged("nomPatronymique")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property nomMarital() As String
            Get
                Return Me.nomMaritalField
            End Get
            Set
                Me.nomMaritalField = value
                Me.RaisePropertyChanged("nomMarital")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property prenomUsuel() As String
            Get
                Return Me.prenomUsuelField
            End Get
            Set
                ' Stored unchanged, with no trimming or case conversion.
                Me.prenomUsuelField = value
                Me.RaisePropertyChanged("prenomUsuel")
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/CPS")>  _
    Partial Public Class type_donnees_CPS
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The holder sub-tree. Null omits the porteur element, leaving only the niveau attribute.
        ''' </summary>
        Private porteurField As type_porteur
        
        ''' <summary>
        ''' The initializer gives a new instance niveau "01.00" without raising PropertyChanged. No
        ''' DefaultValue attribute is present, so this value is written out. When reading XML that
        ''' lacks niveau, the object keeps "01.00"; when niveau is present, the value from the XML
        ''' replaces it.
        ''' </summary>
        Private niveauField As String = "01.00"
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property porteur() As type_porteur
            Get
                Return Me.porteurField
            End Get
            Set
                Me.porteurField = value
                Me.RaisePropertyChanged("porteur")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute on the root element. Assigning null removes the default and
        ''' omits the attribute.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
    Partial Public Class type_naissance
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' rang is an attribute, and the birth value itself is the element's text.
        ''' </summary>
        Private rangField As String
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rang() As String
            Get
                Return Me.rangField
            End Get
            Set
                Me.rangField = value
                Me.RaisePropertyChanged("rang")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText makes Value the inner text of the element, so this type can hold attributes but
        ''' no child elements.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' Stored as text without date parsing or format checks, so any string is accepted
                ' and round-trips unchanged.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same notification helper as the other classes; handlers receive the property name "rang"
        ''' or "Value".
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
