' Stands for the body of a SOAP envelope as open content. No named member claims anything, so
' XmlSerializer puts every child element into Any and every attribute into AnyAttr. Both setters
' replace the whole array and raise PropertyChanged.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "body"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2003/05/soap-envelope")> _
Public Class Body
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Typed as XmlElement without XmlText, so only child elements are captured and text directly
    ''' inside the body is not kept.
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
            ' Stored by reference: editing items of the assigned array later raises no
            ' notification, only a new assignment does.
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
    ''' Listeners receive the literal name given by each setter, so it must match the property name
    ''' exactly.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

#End Region
