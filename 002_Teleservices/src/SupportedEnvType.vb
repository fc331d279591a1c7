' Carries one qualified name as an attribute in the SOAP envelope namespace. Each assignment
' raises PropertyChanged.
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.ComponentModel

#Region "supported_environment"

''' <remarks/>
<GeneratedCodeAttribute("System.Xml", "4.8.3752.0"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute([Namespace]:="http://www.w3.org/2003/05/soap-envelope")> _
Public Class SupportedEnvType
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
            ' The literal is lowercase to match the property exactly.
            Me.qnameField = value
            Me.RaisePropertyChanged("qname")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' With no handler attached, RaiseEvent does nothing.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

#End Region
