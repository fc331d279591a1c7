' Stands for the header of a SOAP envelope as open content. No named member claims anything, so
' XmlSerializer collects every child element into Any and every attribute into AnyAttr. Envelope
' writes this before Body because of its Order value.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "header"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2003/05/soap-envelope")> _
Public Class Header
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Typed as XmlElement without XmlText, so only child header elements are kept and loose text
    ''' is not.
    ''' </summary>
    Private anyField() As System.Xml.XmlElement

    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <remarks/>
    <XmlAnyElementAttribute(Order:=0)> _
    Public Property Any() As System.Xml.XmlElement()
        Get
            Return Me.anyField
        End Get
        Set(ByVal value() As System.Xml.XmlElement)
            ' Stored by reference; changing items of the array afterwards raises no
            ' PropertyChanged.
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

    ''' <summary>
    ''' Each setter supplies its own name as a literal, which must match the property for listeners
    ''' to react.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

#End Region
