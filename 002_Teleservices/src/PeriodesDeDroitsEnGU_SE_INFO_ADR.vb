#Region "Imports"

Imports System.Diagnostics
Imports System.Runtime.CompilerServices
Imports System.Xml

Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

#End Region

''' <summary>
''' Carries a start and an end date for XmlSerializer in the urn:ir:se_info_adr namespace, used as
''' ContratComplementaireEnGU_SE_INFO_ADR.PeriodesDeDroitsEnGU. Each Date element is paired with a
''' Boolean Specified property that XmlSerializer consults by naming convention. A date is written
''' only when its flag is True, and reading a document sets the flag when the element is present.
''' Setting a date does not set its flag, so callers must set both. Every setter raises
''' PropertyChanged after storing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")>  _
<System.SerializableAttribute()>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
<System.ComponentModel.DesignerCategoryAttribute("code")>  _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:se_info_adr")>  _
Public Class PeriodesDeDroitsEnGU_SE_INFO_ADR
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private datedeDebutdesdroitsGUField As Date
    
    ''' <summary>
    ''' Defaults to False, so DatedeDebutdesdroitsGU is left out of the XML until a caller sets this
    ''' flag.
    ''' </summary>
    Private datedeDebutdesdroitsGUFieldSpecified As Boolean
    
    Private datedeFindesdroitsGUField As Date
    
    Private datedeFindesdroitsGUFieldSpecified As Boolean
    
    ''' <summary>
    ''' DataType date writes only the yyyy-MM-dd calendar part, so any time of day held in the
    ''' stored value is lost on a round trip.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=0)>  _
    Public Property DatedeDebutdesdroitsGU() As Date
        Get
            Return Me.datedeDebutdesdroitsGUField
        End Get
        Set
            Me.datedeDebutdesdroitsGUField = value
            Me.RaisePropertyChanged("DatedeDebutdesdroitsGU")
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML; it still acts as the presence switch for
    ''' DatedeDebutdesdroitsGU because its name is that property's name plus Specified.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property DatedeDebutdesdroitsGUSpecified() As Boolean
        Get
            Return Me.datedeDebutdesdroitsGUFieldSpecified
        End Get
        Set
            Me.datedeDebutdesdroitsGUFieldSpecified = value
            Me.RaisePropertyChanged("DatedeDebutdesdroitsGUSpecified")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=1)>  _
    Public Property DatedeFindesdroitsGU() As Date
        Get
            Return Me.datedeFindesdroitsGUField
        End Get
        Set
            Me.datedeFindesdroitsGUField = value
            Me.RaisePropertyChanged("DatedeFindesdroitsGU")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property DatedeFindesdroitsGUSpecified() As Boolean
        Get
            Return Me.datedeFindesdroitsGUFieldSpecified
        End Get
        Set
            Me.datedeFindesdroitsGUFieldSpecified = value
            Me.RaisePropertyChanged("DatedeFindesdroitsGUSpecified")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
