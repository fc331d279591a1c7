' Represents a manifest from the XML Signature namespace: a list of Reference elements plus an
' optional Id attribute. Each property change raises PropertyChanged.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "ManifestType"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2000/09/xmldsig#")> _
Public Class ManifestType
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' XmlElement on the array writes each item as its own Reference element directly under the
    ''' manifest, with no wrapping element; Nothing or an empty array writes none.
    ''' </summary>
    Private referenceField() As ReferenceType

    ''' <summary>
    ''' Written as an attribute of type ID; Nothing leaves it out.
    ''' </summary>
    Private idField As String

    ''' <remarks/>
    <XmlElementAttribute("Reference", Order:=0)> _
    Public Property Reference() As ReferenceType()
        Get
            Return Me.referenceField
        End Get
        Set(ByVal value() As ReferenceType)
            ' Assigning a new array raises the event, but editing items of the current array does
            ' not.
            Me.referenceField = value
            Me.RaisePropertyChanged("Reference")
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
