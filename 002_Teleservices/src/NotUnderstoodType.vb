' Carries a single qualified name as an attribute in the SOAP envelope namespace, raising
' PropertyChanged on each assignment.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "not_understood"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2003/05/soap-envelope")> _
Public Class NotUnderstoodType
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' An XmlQualifiedName pairs a local name with a namespace; Nothing leaves the attribute out.
    ''' </summary>
    Private qnameField As System.Xml.XmlQualifiedName

    ''' <remarks/>
    <XmlAttributeAttribute()> _
    Public Property qname() As System.Xml.XmlQualifiedName
        Get
            Return Me.qnameField
        End Get
        Set(ByVal value As System.Xml.XmlQualifiedName)
            ' The literal uses the lowercase name so it matches the property as declared.
            Me.qnameField = value
            Me.RaisePropertyChanged("qname")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

#End Region
