' Describes the action tied to a problem in the WS-Addressing namespace: an Action element, then a
' SoapAction URI element, plus any extra attributes. The Order values fix that element sequence
' when written. Each setter stores the value and raises PropertyChanged.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "ProblemActionType"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")> _
Public Class ProblemActionType
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Comes first (Order 0) and is omitted when Nothing; its content is written by
    ''' AttributedURIType's own mapping.
    ''' </summary>
    Private actionField As AttributedURIType

    ''' <summary>
    ''' Kept as a plain string marked anyURI and written second; the value is stored exactly as
    ''' assigned.
    ''' </summary>
    Private soapActionField As String

    ''' <summary>
    ''' Takes every attribute of the element, because no named attribute member is declared.
    ''' </summary>
    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <remarks/>
    <XmlElementAttribute(Order:=0)> _
    Public Property Action() As AttributedURIType
        Get
            Return Me.actionField
        End Get
        Set(ByVal value As AttributedURIType)
            Me.actionField = value
            Me.RaisePropertyChanged("Action")
        End Set
    End Property

    ''' <remarks/>
    <XmlElementAttribute(DataType:="anyURI", Order:=1)> _
    Public Property SoapAction() As String
        Get
            Return Me.soapActionField
        End Get
        Set(ByVal value As String)
            ' Raises the event even when the new value equals the old one.
            Me.soapActionField = value
            Me.RaisePropertyChanged("SoapAction")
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
