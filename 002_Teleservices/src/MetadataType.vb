' Carries WS-Addressing metadata as open content. No named members exist, so XmlSerializer
' collects every child element into Any and every attribute into AnyAttr. Each setter replaces the
' whole array and raises PropertyChanged.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "MetadataType"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")> _
Public Class MetadataType
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Typed as XmlElement without XmlText, so only elements are kept and loose text is not.
    ''' </summary>
    Private anyField() As System.Xml.XmlElement

    ''' <summary>
    ''' Takes all attributes of the element, since no named attribute member is declared.
    ''' </summary>
    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <remarks/>
    <XmlAnyElementAttribute(Order:=0)> _
    Public Property Any() As System.Xml.XmlElement()
        Get
            Return Me.anyField
        End Get
        Set(ByVal value() As System.Xml.XmlElement)
            ' The array is held by reference, so later edits to its items raise no notification.
            Me.anyField = value
            Me.RaisePropertyChanged("Any")
        End Set
    End Property

    ''' <remarks/>
    <XmlAnyAttributeAttribute()> _
    Public Property AnyAttr() As System.Xml.XmlAttribute()
        Get
            Return Me.anyAttrField
        End Get
        Set(ByVal value() As System.Xml.XmlAttribute)
            Me.anyAttrField = value
            Me.RaisePropertyChanged("AnyAttr")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

#End Region
