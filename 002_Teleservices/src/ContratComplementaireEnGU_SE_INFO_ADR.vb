#Region "Imports"

Imports System.Diagnostics
Imports System.Runtime.CompilerServices
Imports System.Xml

Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

#End Region

''' <summary>
''' Holds one XML record in the urn:ir:se_info_adr namespace for XmlSerializer. It has six string
''' elements followed by two nested objects, PeriodesDeDroitsEnGU_SE_INFO_ADR and
''' GarantiesComplementairesEnGU_SE_INFO_ADR, written and read in the sequence set by each Order
''' value. Each public property is backed by a private field. Its setter stores the value and then
''' raises PropertyChanged with the property's own name, so listeners read the new value. No setter
''' validates or compares the value, so assigning the same value again still raises the event.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")>  _
<System.SerializableAttribute()>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_info_adr")>  _
Public Class ContratComplementaireEnGU_SE_INFO_ADR
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private identifiantdeOrganismecomplementaireGUField As String
    
    Private codeGarantiesEffectivesField As String
    
    Private codeIndicateurdetraitementenGUField As String
    
    Private typedeServiceAssocieContratenGUField As String
    
    Private identifiantdeOrganismeComplementaireField As String
    
    Private codeAiguillageSTSenGUField As String
    
    Private periodesDeDroitsEnGUField As PeriodesDeDroitsEnGU_SE_INFO_ADR
    
    Private garantiesComplementairesEnGUField As GarantiesComplementairesEnGU_SE_INFO_ADR
    
    ''' <summary>
    ''' Order values 0 through 7 fix element positions on both write and read; XmlSerializer
    ''' requires that once one member of a type uses Order, every serialized member does, so a new
    ''' property needs its own Order value too.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property IdentifiantdeOrganismecomplementaireGU() As String
        Get
            Return Me.identifiantdeOrganismecomplementaireGUField
        End Get
        Set
            Me.identifiantdeOrganismecomplementaireGUField = value
            ' The string passed here must match the property name exactly, because PropertyChanged
            ' consumers look properties up by that text; renaming the property without updating
            ' this string breaks notifications without any error.
            Me.RaisePropertyChanged("IdentifiantdeOrganismecomplementaireGU")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property CodeGarantiesEffectives() As String
        Get
            Return Me.codeGarantiesEffectivesField
        End Get
        Set
            Me.codeGarantiesEffectivesField = value
            Me.RaisePropertyChanged("CodeGarantiesEffectives")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property CodeIndicateurdetraitementenGU() As String
        Get
            Return Me.codeIndicateurdetraitementenGUField
        End Get
        Set
            Me.codeIndicateurdetraitementenGUField = value
            Me.RaisePropertyChanged("CodeIndicateurdetraitementenGU")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
    Public Property TypedeServiceAssocieContratenGU() As String
        Get
            Return Me.typedeServiceAssocieContratenGUField
        End Get
        Set
            Me.typedeServiceAssocieContratenGUField = value
            Me.RaisePropertyChanged("TypedeServiceAssocieContratenGU")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
    Public Property IdentifiantdeOrganismeComplementaire() As String
        Get
            Return Me.identifiantdeOrganismeComplementaireField
        End Get
        Set
            Me.identifiantdeOrganismeComplementaireField = value
            Me.RaisePropertyChanged("IdentifiantdeOrganismeComplementaire")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
    Public Property CodeAiguillageSTSenGU() As String
        Get
            Return Me.codeAiguillageSTSenGUField
        End Get
        Set
            Me.codeAiguillageSTSenGUField = value
            Me.RaisePropertyChanged("CodeAiguillageSTSenGU")
        End Set
    End Property
    
    ''' <summary>
    ''' A Nothing value for either nested object makes XmlSerializer omit that element; the nested
    ''' objects raise their own PropertyChanged, which this class does not subscribe to or relay.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
    Public Property PeriodesDeDroitsEnGU() As PeriodesDeDroitsEnGU_SE_INFO_ADR
        Get
            Return Me.periodesDeDroitsEnGUField
        End Get
        Set
            Me.periodesDeDroitsEnGUField = value
            Me.RaisePropertyChanged("PeriodesDeDroitsEnGU")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
    Public Property GarantiesComplementairesEnGU() As GarantiesComplementairesEnGU_SE_INFO_ADR
        Get
            Return Me.garantiesComplementairesEnGUField
        End Get
        Set
            Me.garantiesComplementairesEnGUField = value
            Me.RaisePropertyChanged("GarantiesComplementairesEnGU")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so every setter works without
    ''' subscribers; being Protected lets derived types raise notifications too.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
