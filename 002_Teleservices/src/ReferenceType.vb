Option Strict Off
Option Explicit On

''' <summary>
''' Describes one signature reference of the XML Signature namespace: a digest carried as base64
''' text, plus Id, URI and Type attributes. XmlSerializer reads and writes it through the
''' properties. Each setter keeps the new value and then raises PropertyChanged with the property's
''' own name, without checking whether the value changed.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2000/09/xmldsig#")>  _
Public Class ReferenceType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private digestValueField() As Byte
    
    Private idField As String
    
    Private uRIField As String
    
    Private typeField As String
    
    ''' <summary>
    ''' The bytes are written as base64 text, so a 32-byte digest becomes a 44-character string
    ''' ending in one '=' of padding, and reading turns that text back into the bytes.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Order:=0)>  _
    Public Property DigestValue() As Byte()
        Get
            Return Me.digestValueField
        End Get
        Set
            ' Replacing the array notifies; editing its bytes in place does not.
            Me.digestValueField = value
            Me.RaisePropertyChanged("DigestValue")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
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
    ''' URI and Type are plain strings typed anyURI and are written as given; a Nothing value leaves
    ''' its attribute out of the output.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="anyURI")>  _
    Public Property URI() As String
        Get
            Return Me.uRIField
        End Get
        Set
            Me.uRIField = value
            Me.RaisePropertyChanged("URI")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="anyURI")>  _
    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
            Me.RaisePropertyChanged("Type")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
