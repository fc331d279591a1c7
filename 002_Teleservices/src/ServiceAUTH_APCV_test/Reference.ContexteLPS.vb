' Data classes that XmlSerializer turns into XML and reads back from XML, in three XML namespaces.
' They cover patient and contract records, a request that carries only a version attribute, a URI
' holder with open-ended attributes, and a context record that describes the issuing software.
' Each property setter stores the value and then raises PropertyChanged with the property's own
' name, so listeners see every assignment. Attribute markers decide the XML shape: XmlAttribute
' members become attributes, XmlText members become the element's text, and XmlElement members
' with Order become child elements in ascending Order. Nested types are linked by reference, so
' ContexteLPS holds a LOGICIEL, which in turn holds an IdentiteStringRef.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServiceAUTH_APCV_test
    
    ''' <summary>
    ''' Simple-content type: one attribute plus text. With cle set to "A" and Value set to "B", it
    ''' is written as an element carrying cle="A" whose text is B. Which element name wraps it is
    ''' decided by the property that refers to it, such as ContratAMOType.NIRAssure, not by this
    ''' class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class NIRType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Stays Nothing until it is assigned or read from XML, and XmlSerializer leaves out a
        ''' Nothing string attribute when writing.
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
        ''' The serializer maps this property to the element's text content rather than to a child
        ''' element, so a type can carry only one such member.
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
        
        ''' <summary>
        ''' Visual Basic backs this event with a hidden field named PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The setters call this after the field is stored, so a handler that reads the property
        ''' back already sees the new value. No equality check is made, so assigning the same value
        ''' again still raises the event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate to a local first means a handler that unsubscribes on another
            ' thread between the check and the call cannot make the invocation hit Nothing.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Pairs a NIRType with an OrganismeAMOType as two child elements. Both references start as
    ''' Nothing, and a Nothing child is left out of the XML rather than written empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class ContratAMOType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nIRAssureField As NIRType
        
        Private organismeAMOField As OrganismeAMOType
        
        ''' <summary>
        ''' Order 0 places NIRAssure before OrganismeAMO in the output. XmlSerializer requires that
        ''' once one member of a type uses Order, every serialized element member of that type gives
        ''' one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NIRAssure() As NIRType
            Get
                Return Me.nIRAssureField
            End Get
            Set
                Me.nIRAssureField = value
                Me.RaisePropertyChanged("NIRAssure")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property OrganismeAMO() As OrganismeAMOType
            Get
                Return Me.organismeAMOField
            End Get
            Set
                ' Stores the reference itself, so later changes made through that OrganismeAMOType
                ' instance show up here too, while this class raises no event for them.
                Me.organismeAMOField = value
                Me.RaisePropertyChanged("OrganismeAMO")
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
    ''' Three plain string attributes with no child content. Values are written exactly as assigned,
    ''' with no length or format check, so any padding or zero-filling must be done by the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class OrganismeAMOType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codeRegimeField As String
        
        Private codeCaisseField As String
        
        Private codeCentreField As String
        
        ''' <summary>
        ''' Attribute order in the XML follows member order but carries no meaning, unlike the
        ''' Order-numbered elements of the other types.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeRegime() As String
            Get
                Return Me.codeRegimeField
            End Get
            Set
                Me.codeRegimeField = value
                Me.RaisePropertyChanged("codeRegime")
            End Set
        End Property
        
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Groups IdentitePatient and CarteVitaleIndividu as two ordered child elements. This class
    ''' only holds the references and forwards nothing from its children's own PropertyChanged
    ''' events.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class IndividuType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private identitePatientField As IdentitePatientType
        
        Private carteVitaleIndividuField As CarteVitaleIndividuType
        
        ''' <summary>
        ''' Written first, at Order 0. A caller that binds to this object is told when the whole
        ''' IdentitePatient reference is replaced, but not when one of its inner properties changes.
        ''' </summary>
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Request element whose only content is a version attribute, so a fresh instance written out
    ''' with no changes still produces the element carrying version="1.0".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class RestituerContexteApCVReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Field initializer runs when the object is constructed, before the serializer applies any
        ''' XML, so an incoming request without a version attribute keeps "1.0". Assigning Nothing
        ''' removes the attribute from the output.
        ''' </summary>
        Private versionField As String = "1.0"
        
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds a URI as text and keeps every attribute it does not map in AnyAttr, which lets extra
    ''' attributes survive a read followed by a write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
    Public Class AttributedURIType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Array of raw XmlAttribute nodes. It is Nothing when the element had no unmapped
        ''' attributes, so callers must check before iterating.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Private valueField As String
        
        ''' <summary>
        ''' When reading, XmlSerializer fills this array with every attribute on the element that no
        ''' other member claims. When writing, it emits each entry as an attribute on the same
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        ''' <summary>
        ''' The anyURI data type makes the serializer treat the text as a URI string. The value is
        ''' still stored and returned as a plain String.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute(DataType:="anyURI")>  _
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Text value paired with an attribute named R, in the ctxlps namespace that LOGICIEL and
    ''' ContexteLPS share.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class IdentiteStringRef
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private rField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' Written as attribute R on the element. Its content is never checked against Value or
        ''' against any other element.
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes the software behind a context through four ordered child elements. IDAM is a
    ''' nested IdentiteStringRef, so it is written with its own R attribute and text, while Version,
    ''' Instance and Nom are simple text elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class LOGICIEL
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private iDAMField As IdentiteStringRef
        
        Private versionField As String
        
        Private instanceField As String
        
        Private nomField As String
        
        ''' <summary>
        ''' Order 0 to 3 fixes the output sequence as IDAM, Version, Instance, Nom, whatever the
        ''' order in which the setters were called.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IDAM() As IdentiteStringRef
            Get
                Return Me.iDAMField
            End Get
            Set
                Me.iDAMField = value
                Me.RaisePropertyChanged("IDAM")
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike ContexteLPS.Version, which is an attribute, this Version is a child element, so
        ''' the two do not collide even though their names are the same.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Instance() As String
            Get
                Return Me.instanceField
            End Get
            Set
                Me.instanceField = value
                Me.RaisePropertyChanged("Instance")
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Root-level context record. Id, Temps, Emetteur and LPS are ordered child elements, while
    ''' Nature and Version sit as attributes on the ContexteLPS element itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class ContexteLPS
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private idField As String
        
        ''' <summary>
        ''' Date is a value type, so unlike the other fields it is never Nothing. If it is never
        ''' set, it holds Date.MinValue, and that value is still written out.
        ''' </summary>
        Private tempsField As Date
        
        Private emetteurField As String
        
        Private lPSField As LOGICIEL
        
        Private natureField As String
        
        Private versionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an xs:dateTime element. Because the type is Date, it is always present in the
        ''' output, even when the caller never assigned it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Temps() As Date
            Get
                Return Me.tempsField
            End Get
            Set
                Me.tempsField = value
                Me.RaisePropertyChanged("Temps")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Emetteur() As String
            Get
                Return Me.emetteurField
            End Get
            Set
                Me.emetteurField = value
                Me.RaisePropertyChanged("Emetteur")
            End Set
        End Property
        
        ''' <summary>
        ''' Replacing the LOGICIEL reference raises PropertyChanged for LPS. Changes made inside the
        ''' existing LOGICIEL raise events only on that object's own PropertyChanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property LPS() As LOGICIEL
            Get
                Return Me.lPSField
            End Get
            Set
                Me.lPSField = value
                Me.RaisePropertyChanged("LPS")
            End Set
        End Property
        
        ''' <summary>
        ''' Attributes are not part of the Order sequence, so Nature and Version can appear on the
        ''' element in any order when read.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Nature() As String
            Get
                Return Me.natureField
            End Get
            Set
                Me.natureField = value
                Me.RaisePropertyChanged("Nature")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' A subclass can call this to announce a property it adds. The string passed should match
        ''' the property name exactly, because listeners usually compare it by name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
