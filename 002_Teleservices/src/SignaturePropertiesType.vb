' Represents a set of signature properties from the XML Signature namespace: repeated
' SignatureProperty elements and an optional Id attribute. Each setter raises PropertyChanged
' after storing its value.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "SignaturePropertiesType"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2000/09/xmldsig#")> _
Public Class SignaturePropertiesType
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' XmlElement on the array writes each item as its own SignatureProperty element directly under
    ''' this one, with no wrapper; Nothing or an empty array writes none.
    ''' </summary>
    Private signaturePropertyField() As SignaturePropertyType

    ''' <summary>
    ''' Written as an attribute of type ID and omitted when Nothing.
    ''' </summary>
    Private idField As String

    ''' <remarks/>
    <XmlElementAttribute("SignatureProperty", Order:=0)> _
    Public Property SignatureProperty() As SignaturePropertyType()
        Get
            Return Me.signaturePropertyField
        End Get
        Set(ByVal value() As SignaturePropertyType)
            ' Stored by reference, so changing items of the array later raises no notification.
            Me.signaturePropertyField = value
            Me.RaisePropertyChanged("SignatureProperty")
        End Set
    End Property

    ''' <remarks/>
    <XmlAttributeAttribute(DataType:="ID")> _
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
            Me.RaisePropertyChanged("Id")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

#End Region
