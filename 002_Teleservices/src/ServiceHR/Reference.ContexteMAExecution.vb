' Maps a tree of XML elements onto plain .NET objects so that XmlSerializer can read and write
' them. CURMEDContexteMAExecution is the root of the tree. It holds one Cadre, repeated
' ActeFacture and PrestationFacturee entries, and an Executant.
' CURMEDContexteMAArretDeTravailReprisedActivite and CURMEDContexteMAServiceFacture stand apart
' from that tree. Each property's attributes set its element name, its place in the sequence, and
' whether it is written as a child element or as an XML attribute. Each setter stores the value
' and then calls the class's own RaisePropertyChanged, so a listener is told about every
' assignment, including one that writes back the same value.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServiceHR
    
    ''' <summary>
    ''' The XmlType attribute with AnonymousType marks this class as the content of an element whose
    ''' type has no name of its own in the schema, so the class name never appears in the XML.
    ''' Serializable allows runtime serialization. DebuggerStepThrough makes the debugger step over
    ''' these accessors. DesignerCategory("code") makes the IDE open the class in code view rather
    ''' than a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAArretDeTravailReprisedActivite
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Starts as Nothing. While it stays Nothing, XmlSerializer leaves out the Type element,
        ''' because the element is not marked IsNullable.
        ''' </summary>
        Private typeField As Simple_Code
        
        ''' <summary>
        ''' Order:=0 puts Type first among the child elements. XmlSerializer needs every serialized
        ''' element in a class to carry an Order once any of them does, so a new element added here
        ''' needs one too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Type() As Simple_Code
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                ' Runs after the field is written, so a handler that reads Type sees the new
                ' value.
                Me.RaisePropertyChanged("Type")
            End Set
        End Property
        
        ''' <summary>
        ''' Implements INotifyPropertyChanged so that data-binding code can watch this object. The
        ''' compiler backs the event with a hidden field named PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raises PropertyChanged with the name of the property that changed. Each setter passes a
        ''' literal name, so renaming a property also means editing its string here. If no handler
        ''' is attached, the call does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate into a local means the null check and the call both use the
            ' same list of handlers. A handler removed on another thread in between cannot cause a
            ' null reference.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries a Date with its Specified flag, followed by two Simple_Code children. The element
    ''' order is Date, Risque, Exoneration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAServiceFacture
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private dateField As Date
        
        ''' <summary>
        ''' Companion flag for dateField. It starts False, so a new instance writes no Date element
        ''' until the caller sets DateSpecified to True.
        ''' </summary>
        Private dateFieldSpecified As Boolean
        
        Private risqueField As Simple_Code
        
        Private exonerationField As Simple_Code
        
        ''' <summary>
        ''' DataType "date" makes XmlSerializer write only the calendar part in xs:date form, so any
        ''' time of day on the value is dropped. The brackets are needed because Date is a Visual
        ''' Basic keyword.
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
        ''' XmlIgnore stops the flag itself from becoming an element. XmlSerializer finds it by the
        ''' "Specified" suffix and writes Date only when it is True. When reading, it sets the flag
        ''' to True when a Date element is present. For example, setting Date alone and serializing
        ''' gives no Date element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateSpecified() As Boolean
            Get
                Return Me.dateFieldSpecified
            End Get
            Set
                Me.dateFieldSpecified = value
                Me.RaisePropertyChanged("DateSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Order:=1 puts Risque after Date and before Exoneration. If Risque is Nothing, it is left
        ''' out and Exoneration follows Date directly.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Risque() As Simple_Code
            Get
                Return Me.risqueField
            End Get
            Set
                Me.risqueField = value
                Me.RaisePropertyChanged("Risque")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Exoneration() As Simple_Code
            Get
                Return Me.exonerationField
            End Get
            Set
                Me.exonerationField = value
                Me.RaisePropertyChanged("Exoneration")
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
    
    ''' <summary>
    ''' Root of the execution tree. Its children are written in the sequence Cadre, every
    ''' ActeFacture, every PrestationFacturee, then Executant. With two acts and one service, the
    ''' child elements come out as Cadre, ActeFacture, ActeFacture, PrestationFacturee, Executant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAExecution
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private cadreField As CURMEDContexteMAExecutionCadre
        
        ''' <summary>
        ''' Stored as a plain array. Changing an element inside the array does not go through the
        ''' setter, so it raises no PropertyChanged. Only assigning a whole new array does.
        ''' </summary>
        Private acteFactureField() As CURMEDContexteMAExecutionActeFacture
        
        Private prestationFactureeField() As CURMEDContexteMAExecutionPrestationFacturee
        
        Private executantField As CURMEDContexteMAExecutionExecutant
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Cadre() As CURMEDContexteMAExecutionCadre
            Get
                Return Me.cadreField
            End Get
            Set
                Me.cadreField = value
                Me.RaisePropertyChanged("Cadre")
            End Set
        End Property
        
        ''' <summary>
        ''' Naming the element on an array property makes each item a sibling ActeFacture element
        ''' directly under this one, with no wrapping list element. A Nothing array writes no
        ''' ActeFacture elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ActeFacture", Order:=1)>  _
        Public Property ActeFacture() As CURMEDContexteMAExecutionActeFacture()
            Get
                Return Me.acteFactureField
            End Get
            Set
                Me.acteFactureField = value
                Me.RaisePropertyChanged("ActeFacture")
            End Set
        End Property
        
        ''' <summary>
        ''' Order:=2 keeps all PrestationFacturee siblings after the last ActeFacture. As with
        ''' ActeFacture, the items repeat directly under the parent element with no wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PrestationFacturee", Order:=2)>  _
        Public Property PrestationFacturee() As CURMEDContexteMAExecutionPrestationFacturee()
            Get
                Return Me.prestationFactureeField
            End Get
            Set
                Me.prestationFactureeField = value
                Me.RaisePropertyChanged("PrestationFacturee")
            End Set
        End Property
        
        ''' <summary>
        ''' Order:=3 makes Executant the last child, after all the repeated entries.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Executant() As CURMEDContexteMAExecutionExecutant
            Get
                Return Me.executantField
            End Get
            Set
                Me.executantField = value
                Me.RaisePropertyChanged("Executant")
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
    
    ''' <summary>
    ''' Code and Libelle are child elements, in that order. A, L, V and Q go on the Cadre element
    ''' itself as XML attributes, so they take no part in the element order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAExecutionCadre
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeField As String
        
        Private libelleField As String
        
        Private aField As String
        
        Private lField As String
        
        Private vField As String
        
        Private qField As String
        
        ''' <summary>
        ''' A Nothing string leaves out the Code element. An empty string still writes an empty Code
        ''' element.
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
        ''' XmlAttribute writes this as an attribute named A on the Cadre start tag. When the value
        ''' is Nothing, the attribute is left out.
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Unlike CURMEDContexteMAServiceFacture, this class has no DateSpecified flag. XmlSerializer
    ''' therefore always writes the Date element, even when no date was set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAExecutionActeFacture
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private dateField As Date
        
        Private risqueField As Simple_Code
        
        Private exonerationField As Simple_Code
        
        Private acteField As CURMEDContexteMAExecutionActeFactureActe
        
        ''' <summary>
        ''' With no Specified companion, an instance whose date was never set still writes
        ''' Date.MinValue in xs:date form. Callers have to set a real date before serializing.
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
        Public Property Risque() As Simple_Code
            Get
                Return Me.risqueField
            End Get
            Set
                Me.risqueField = value
                Me.RaisePropertyChanged("Risque")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Exoneration() As Simple_Code
            Get
                Return Me.exonerationField
            End Get
            Set
                Me.exonerationField = value
                Me.RaisePropertyChanged("Exoneration")
            End Set
        End Property
        
        ''' <summary>
        ''' Order:=3 places Acte after Exoneration. Its code, label and attribute values live in
        ''' CURMEDContexteMAExecutionActeFactureActe.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Acte() As CURMEDContexteMAExecutionActeFactureActe
            Get
                Return Me.acteField
            End Get
            Set
                Me.acteField = value
                Me.RaisePropertyChanged("Acte")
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
    
    ''' <summary>
    ''' Has the same shape as CURMEDContexteMAExecutionCadre: Code and Libelle as ordered child
    ''' elements, and A, L, V, Q as attributes on the Acte element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAExecutionActeFactureActe
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeField As String
        
        Private libelleField As String
        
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
        ''' Becomes an attribute on the Acte start tag, not a child element. Attribute order has no
        ''' meaning in XML, so these four carry no Order value.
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds one billed service. Date, Quantite and Coefficient are value types, so each one needs
    ''' a Specified flag before it can be left out. The child element order is Date, Risque,
    ''' Exoneration, Nature, Quantite, Coefficient, then the repeated DetailDePrestation entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAExecutionPrestationFacturee
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private dateField As Date
        
        Private dateFieldSpecified As Boolean
        
        Private risqueField As Simple_Code
        
        Private exonerationField As Simple_Code
        
        Private natureField As CURMEDContexteMAExecutionPrestationFactureeNature
        
        ''' <summary>
        ''' Decimal keeps the exact decimal digits read from the XML, with no binary rounding. Its
        ''' default is 0, which is written only if QuantiteSpecified is True.
        ''' </summary>
        Private quantiteField As Decimal
        
        Private quantiteFieldSpecified As Boolean
        
        Private coefficientField As Decimal
        
        Private coefficientFieldSpecified As Boolean
        
        Private detailDePrestationField() As CURMEDContexteMAExecutionPrestationFactureeDetailDePrestation
        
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
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateSpecified() As Boolean
            Get
                Return Me.dateFieldSpecified
            End Get
            Set
                Me.dateFieldSpecified = value
                Me.RaisePropertyChanged("DateSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Risque() As Simple_Code
            Get
                Return Me.risqueField
            End Get
            Set
                Me.risqueField = value
                Me.RaisePropertyChanged("Risque")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Exoneration() As Simple_Code
            Get
                Return Me.exonerationField
            End Get
            Set
                Me.exonerationField = value
                Me.RaisePropertyChanged("Exoneration")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Nature() As CURMEDContexteMAExecutionPrestationFactureeNature
            Get
                Return Me.natureField
            End Get
            Set
                Me.natureField = value
                Me.RaisePropertyChanged("Nature")
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when QuantiteSpecified is True. For example, Quantite = 2.5 with the flag
        ''' True writes a Quantite element holding 2.5. With the flag False, nothing is written,
        ''' whatever the value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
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
        ''' Setting Quantite does not set this flag, and this setter does not touch Quantite.
        ''' Callers have to set both, or the quantity is silently left out of the output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantiteSpecified() As Boolean
            Get
                Return Me.quantiteFieldSpecified
            End Get
            Set
                Me.quantiteFieldSpecified = value
                Me.RaisePropertyChanged("QuantiteSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Order:=5 places Coefficient after Quantite. The pair works the same way as Quantite: the
        ''' value is written only when CoefficientSpecified is True, and it is 0 when the element
        ''' was absent on reading.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Coefficient() As Decimal
            Get
                Return Me.coefficientField
            End Get
            Set
                Me.coefficientField = value
                Me.RaisePropertyChanged("Coefficient")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CoefficientSpecified() As Boolean
            Get
                Return Me.coefficientFieldSpecified
            End Get
            Set
                Me.coefficientFieldSpecified = value
                Me.RaisePropertyChanged("CoefficientSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Items repeat as sibling DetailDePrestation elements after Coefficient, with no wrapping
        ''' element. Replacing the array raises PropertyChanged, but changing an item in place does
        ''' not.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("DetailDePrestation", Order:=6)>  _
        Public Property DetailDePrestation() As CURMEDContexteMAExecutionPrestationFactureeDetailDePrestation()
            Get
                Return Me.detailDePrestationField
            End Get
            Set
                Me.detailDePrestationField = value
                Me.RaisePropertyChanged("DetailDePrestation")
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
    
    ''' <summary>
    ''' Has the same layout as the Cadre and Acte classes: Code and Libelle as ordered elements,
    ''' plus A, L, V and Q as attributes on the Nature element. It is a separate class because the
    ''' XML type is anonymous and belongs to its own parent element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.InterRegimes.fr/namespace/EXP/0/0")>  _
    Public Class CURMEDContexteMAExecutionPrestationFactureeNature
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeField As String
        
        Private libelleField As String
        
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
        ''' Written as an attribute on the Nature tag. When the value is Nothing, the attribute is
        ''' left out; an empty string still writes the attribute with an empty value.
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Called from every setter in this class after the field changes. Listeners get the
        ''' property name as a string and cannot tell whether the value actually changed, since no
        ''' comparison is made before raising.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
