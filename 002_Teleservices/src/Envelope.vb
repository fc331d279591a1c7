' Models the root of a SOAP envelope for XmlSerializer, pairing a Header and a Body from the same
' namespace with any extra attributes. Order 0 and 1 make the header come before the body when
' written. A Header left as Nothing is omitted, so a body-only envelope needs no extra step. Each
' setter raises PropertyChanged after storing its value.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "Open_Envelope"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2003/05/soap-envelope")> _
Public Class Envelope
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Header and Body are held by reference, so edits inside them raise their own PropertyChanged
    ''' events, not this class's.
    ''' </summary>
    Private headerField As Header

    Private bodyField As Body

    ''' <summary>
    ''' Receives every attribute on the envelope element, as no named attribute member is declared
    ''' here.
    ''' </summary>
    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <remarks/>
    <XmlElementAttribute(Order:=0)> _
    Public Property Header() As Header
        Get
            Return Me.headerField
        End Get
        Set(ByVal value As Header)
            Me.headerField = value
            Me.RaisePropertyChanged("Header")
        End Set
    End Property

    ''' <remarks/>
    <XmlElementAttribute(Order:=1)> _
    Public Property Body() As Body
        Get
            Return Me.bodyField
        End Get
        Set(ByVal value As Body)
            ' Assigning Nothing removes the Body element from the written output.
            Me.bodyField = value
            Me.RaisePropertyChanged("Body")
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
