' Defines XML data classes in the urn:siram:lps:ctxlps namespace. LOGICIEL describes software
' through an IDAM identity, a version, an instance and a name. Its IDAM is an IdentiteStringRef,
' which keeps an element's text content together with an R attribute. Every setter stores its
' value and then raises PropertyChanged.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace ServiceDMT
    
    ''' <summary>
    ''' Serialized with IDAM, Version, Instance and Nom as child elements in that order, with string
    ''' values sent as given and no validation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class LOGICIEL
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Nested element whose text and R attribute are kept in an IdentiteStringRef.
        ''' </summary>
        Private iDAMField As IdentiteStringRef
        
        Private versionField As String
        
        Private instanceField As String
        
        Private nomField As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Maps an element's text to Value and its R attribute to R. For example, &lt;IDAM
    ''' R="x"&gt;abc&lt;/IDAM&gt; deserializes to R = "x" and Value = "abc".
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
        
        Public Sub New()
            MyBase.New
        End Sub
        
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
        ''' XmlText binds this property to the element's character content. XmlSerializer allows
        ''' only one such member per class, so extra content must go into attributes.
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
        ''' Raises the shared event after each set; with no handler attached, RaiseEvent does
        ''' nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
