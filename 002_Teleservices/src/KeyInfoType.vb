Option Strict Off
Option Explicit On

''' <summary>
''' Holds a key-info element of the XML Signature namespace for XmlSerializer: unknown child
''' elements are collected in Any, character content in Text, and Id is written as an attribute
''' typed xs:ID. Each setter stores the new value first and then raises PropertyChanged with the
''' property's own name, so a listener always reads the new value.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2000/09/xmldsig#")>  _
Public Class KeyInfoType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private anyField() As System.Xml.XmlElement
    
    Private textField() As String
    
    Private idField As String
    
    <System.Xml.Serialization.XmlAnyElementAttribute(Order:=0)>  _
    Public Property Any() As System.Xml.XmlElement()
        Get
            Return Me.anyField
        End Get
        Set
            ' Only replacing the whole array raises PropertyChanged; changing its items in place
            ' notifies no one.
            Me.anyField = value
            Me.RaisePropertyChanged("Any")
        End Set
    End Property
    
    ''' <summary>
    ''' Each run of character content read from the element becomes one entry of this string array.
    ''' </summary>
    <System.Xml.Serialization.XmlTextAttribute()>  _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set
            Me.textField = value
            Me.RaisePropertyChanged("Text")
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
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
