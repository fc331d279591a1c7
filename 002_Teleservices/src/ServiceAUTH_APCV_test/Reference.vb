' Declares the XmlSerializer data types for a security block and for the bodies of the messages
' that restore and destroy an ApCV context, along with the context and profile types those bodies
' nest. Every class follows one pattern: a private field per property, a setter that stores the
' value and then raises PropertyChanged with the property's name, and attributes that make each
' property either an XML element at a fixed Order or an XML attribute.
' RestituerContexteApCVRepType nests a ContexteApCVRepType and a ProfilApCVType, which in turn
' nests identification, user and individual parts.
Option Strict On
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace ServiceAUTH_APCV_test
    
    ''' <summary>
    ''' Holds the WS-Security block as raw XML rather than as typed members, so the elements and
    ''' attributes it carries pass through without this code interpreting them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
    Public Class SecurityHeaderType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private anyField() As System.Xml.XmlElement
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' On reading, every child element lands in this array in document order, since the class
        ''' maps no other element. On writing, each element is emitted as-is, and Nothing writes no
        ''' children.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                ' Stores the array reference itself, so later changes to the array's items raise
                ' no PropertyChanged.
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        ''' <summary>
        ''' Collects the element's attributes that no other member maps, which here is every
        ''' ordinary attribute. Nothing or an empty array writes none.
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
        ''' With no handlers attached, RaiseEvent does nothing, so the setters work without
        ''' subscribers.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Called from every setter after the field is stored, so handlers read the new value. It
        ''' fires even when the value did not change, because the setters do not compare old and new
        ''' values.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for destroying a context: a status element plus version, horodatage and ID
    ''' attributes.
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
        ''' Starts at "1.0". A reply built in code therefore carries version="1.0" unless it is set
        ''' otherwise. A deserialized reply that lacks the attribute also keeps "1.0", because the
        ''' serializer only sets members it finds.
        ''' </summary>
        Private versionField As String = "1.0"
        
        ''' <summary>
        ''' Date is a value type and there is no Specified flag, so this attribute is always
        ''' serialized; if left unset it goes out as Date.MinValue.
        ''' </summary>
        Private horodatageField As Date
        
        Private idField As String
        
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
        ''' Serialized as an xs:ID attribute. The XML rules for that type require an NCName that is
        ''' unique within the document, so a value starting with a digit or containing spaces would
        ''' not fit.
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries only the context identifier and serves as the ContexteApCV part of a destroy
    ''' request. If Identifiant is Nothing, its element is left out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0")>  _
    Public Class ContexteApCVReqType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for destroying a context: it names the context through a nested
    ''' ContexteApCVReqType and carries a version attribute.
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
        ''' If left Nothing, no ContexteApCV element is written, so the request names no context.
        ''' </summary>
        Private contexteApCVField As ContexteApCVReqType
        
        ''' <summary>
        ''' Defaults to "1.0" like the reply types, so a request built with only ContexteApCV set
        ''' still carries a version.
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for restoring a context: status, then the context itself, then the profile, in
    ''' that element order. It also carries the same version, horodatage and ID attributes as the
    ''' destroy reply.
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
        
        Private contexteApCVField As ContexteApCVRepType
        
        Private profilApCVField As ProfilApCVType
        
        Private versionField As String = "1.0"
        
        Private horodatageField As Date
        
        Private idField As String
        
        ''' <summary>
        ''' The Order values 0, 1 and 2 on CodeStatut, ContexteApCV and ProfilApCV fix the child
        ''' element sequence on output and the sequence expected on input. XmlSerializer requires
        ''' that once one member uses Order, every element member does, so a new element needs its
        ''' own Order value.
        ''' </summary>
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
        
        ''' <summary>
        ''' Always written, like the other Date attributes; an unset value goes out as
        ''' Date.MinValue.
        ''' </summary>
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes a restored context: its end of validity, its identifier and its token, written as
    ''' elements in that order.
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
        ''' A Date element without a Specified flag is always written. If a received reply lacks the
        ''' element, this field stays at Date.MinValue.
        ''' </summary>
        Private dateFinValiditeField As Date
        
        Private identifiantField As String
        
        ''' <summary>
        ''' Kept as an opaque string; nothing in this class reads or checks it.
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Groups the profile returned with a restored context: identification, then user, then any
    ''' number of individuals.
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
        ''' Nothing and an empty array both produce no Individu elements on output.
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
        ''' Named "Individu" without XmlArray, so each item becomes a sibling Individu element
        ''' directly under the profile, with no container element. A profile with three individuals
        ''' writes three consecutive Individu elements after Utilisateur.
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
        
        ''' <summary>
        ''' Raised with the exact property name string. If a property is renamed, its string must
        ''' change too, or listeners waiting for the old name stop updating.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
