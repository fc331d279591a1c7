#Region "Imports"

Imports System.Diagnostics
Imports System.Runtime.CompilerServices
Imports System.Xml

Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

#End Region

''' <summary>
''' Wraps a single string element, CodeGarantiesComplementairesenGU, in the urn:ir:se_info_adr
''' namespace for XmlSerializer, and is the type of
''' ContratComplementaireEnGU_SE_INFO_ADR.GarantiesComplementairesEnGU. The setter stores the value,
''' then raises PropertyChanged with the property's name.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")>  _
<System.SerializableAttribute()>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_info_adr")>  _
Public Class GarantiesComplementairesEnGU_SE_INFO_ADR
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private codeGarantiesComplementairesenGUField As String
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property CodeGarantiesComplementairesenGU() As String
        Get
            Return Me.codeGarantiesComplementairesenGUField
        End Get
        Set
            ' Left as Nothing, the element is omitted on serialization, while an empty string is
            ' still written as an empty element.
            Me.codeGarantiesComplementairesenGUField = value
            Me.RaisePropertyChanged("CodeGarantiesComplementairesenGU")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
