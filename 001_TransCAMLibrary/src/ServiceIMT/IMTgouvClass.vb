' Defines XML data contracts for two message parts: a ContexteLPS context with its LOGICIEL block
' and IdentiteStringRef identifier in the ctxlps namespace, and MedecinTraitant_SI_INFOMT, its
' identifier, telecom and address records plus Couverture_SI_INFOMT in the beneficiaire namespace.
' XmlSerializer takes the XML shape from the attributes: XmlElement Order fixes child sequence,
' XmlAttribute members land on the parent element, and XmlText members become the element's text.
' Every setter stores the value, then raises PropertyChanged with the property's name so bound
' views refresh. No property is validated, and any reference property may be left Nothing, in
' which case it is omitted from the output.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace ServiceIMT

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:lps:ctxlps")>
    Partial Public Class ContexteLPS
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Only the property setters raise change notifications, so assigning one of these fields
        ''' directly skips PropertyChanged.
        ''' </summary>
        Private idField As String
        ''' <summary>
        ''' Unlike the string fields, this Date can't be Nothing, so a Temps element is always
        ''' written, holding DateTime.MinValue when never set.
        ''' </summary>
        Private tempsField As Date
        Private emetteurField As String
        ''' <summary>
        ''' Serialized as a child LPS element whose content is LOGICIEL's own ordered children.
        ''' </summary>
        Private lPSField As LOGICIEL
        Private natureField As String
        Private versionField As String

        ''' <summary>
        ''' Order 0 to 3 fixes the child sequence Id, Temps, Emetteur, LPS; XmlSerializer requires
        ''' Order on every element member once any has it, so a new element property here needs its
        ''' own Order or serializer construction fails.
        ''' </summary>
        <XmlElement(Order:=0)>
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                ' Storing before notifying lets handlers that read Id back see the new value; the
                ' event fires even when the value is unchanged.
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property Temps() As Date
            Get
                Return Me.tempsField
            End Get
            Set
                Me.tempsField = value
                Me.RaisePropertyChanged("Temps")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property Emetteur() As String
            Get
                Return Me.emetteurField
            End Get
            Set
                Me.emetteurField = value
                Me.RaisePropertyChanged("Emetteur")
            End Set
        End Property

        <XmlElement(Order:=3)>
        Public Property LPS() As LOGICIEL
            Get
                Return Me.lPSField
            End Get
            Set
                Me.lPSField = value
                Me.RaisePropertyChanged("LPS")
            End Set
        End Property

        ''' <summary>
        ''' Nature and Version are attributes on the ContexteLPS element itself, so they take no
        ''' Order and don't affect the child sequence.
        ''' </summary>
        <XmlAttribute()>
        Public Property Nature() As String
            Get
                Return Me.natureField
            End Get
            Set
                Me.natureField = value
                Me.RaisePropertyChanged("Nature")
            End Set
        End Property

        ''' <summary>
        ''' Separate from the Version child element of LOGICIEL; both can appear in one message with
        ''' different values.
        ''' </summary>
        <XmlAttribute()>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property

        ''' <summary>
        ''' Raised by every setter; with no subscribers RaiseEvent does nothing, so instances fresh
        ''' from the deserializer notify nobody even though it fills them through the setters.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Setters pass their property name as a literal, so renaming a property means editing that
        ''' literal too, or bindings watching the new name never refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:lps:ctxlps")>
    Partial Public Class LOGICIEL
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Serializes as one IDAM element carrying an R attribute and text content.
        ''' </summary>
        Private iDAMField As IdentiteStringRef
        Private versionField As String
        Private instanceField As String
        Private nomField As String

        ''' <summary>
        ''' Sequence is IDAM, Version, Instance, Nom; changing an Order value reorders the XML and
        ''' can break readers that expect this order.
        ''' </summary>
        <XmlElement(Order:=0)>
        Public Property IDAM() As IdentiteStringRef
            Get
                Return Me.iDAMField
            End Get
            Set
                Me.iDAMField = value
                Me.RaisePropertyChanged("IDAM")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property Instance() As String
            Get
                Return Me.instanceField
            End Get
            Set
                Me.instanceField = value
                Me.RaisePropertyChanged("Instance")
            End Set
        End Property

        <XmlElement(Order:=3)>
        Public Property Nom() As String
            Get
                Return Me.nomField
            End Get
            Set
                Me.nomField = value
                Me.RaisePropertyChanged("Nom")
            End Set
        End Property

        ''' <summary>
        ''' Same notification pattern as ContexteLPS: each setter above raises this after storing
        ''' its value.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:lps:ctxlps")>
    Partial Public Class IdentiteStringRef
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' R is written as an attribute and Value as the element text, e.g. R = "A" and Value =
        ''' "123" used as LOGICIEL.IDAM give an IDAM element with attribute R="A" and text 123.
        ''' </summary>
        Private rField As String
        Private valueField As String

        <XmlAttribute()>
        Public Property R() As String
            Get
                Return Me.rField
            End Get
            Set
                Me.rField = value
                Me.RaisePropertyChanged("R")
            End Set
        End Property

        ''' <summary>
        ''' When Value is Nothing the element is still written when its owner is set, carrying only
        ''' the R attribute if that is set.
        ''' </summary>
        <XmlText()>
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:beneficiaire")>
    Partial Public Class Adresse_SI_INFOMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' All eleven address parts are optional strings; each one left Nothing is omitted from the
        ''' output rather than written empty.
        ''' </summary>
        Private destinataireField As String
        Private pointRemiseField As String
        Private complementField As String
        Private numeroVoieField As String
        Private indiceRepetitionField As String
        Private typeVoieField As String
        Private nomVoieField As String
        Private mentionDistributionField As String
        Private codePostalField As String
        Private communeField As String
        Private codePaysField As String

        ''' <summary>
        ''' These lowercase property names are used verbatim as element names, so renaming one to
        ''' Pascal case changes the XML tag; Order 0 to 10 matches the field sequence above.
        ''' </summary>
        <XmlElement(Order:=0)>
        Public Property destinataire() As String
            Get
                Return Me.destinataireField
            End Get
            Set
                Me.destinataireField = value
                ' Notification names are lowercase to match these property names exactly.
                Me.RaisePropertyChanged("destinataire")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property pointRemise() As String
            Get
                Return Me.pointRemiseField
            End Get
            Set
                Me.pointRemiseField = value
                Me.RaisePropertyChanged("pointRemise")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property complement() As String
            Get
                Return Me.complementField
            End Get
            Set
                Me.complementField = value
                Me.RaisePropertyChanged("complement")
            End Set
        End Property

        <XmlElement(Order:=3)>
        Public Property numeroVoie() As String
            Get
                Return Me.numeroVoieField
            End Get
            Set
                Me.numeroVoieField = value
                Me.RaisePropertyChanged("numeroVoie")
            End Set
        End Property

        <XmlElement(Order:=4)>
        Public Property indiceRepetition() As String
            Get
                Return Me.indiceRepetitionField
            End Get
            Set
                Me.indiceRepetitionField = value
                Me.RaisePropertyChanged("indiceRepetition")
            End Set
        End Property

        <XmlElement(Order:=5)>
        Public Property typeVoie() As String
            Get
                Return Me.typeVoieField
            End Get
            Set
                Me.typeVoieField = value
                Me.RaisePropertyChanged("typeVoie")
            End Set
        End Property

        <XmlElement(Order:=6)>
        Public Property nomVoie() As String
            Get
                Return Me.nomVoieField
            End Get
            Set
                Me.nomVoieField = value
                Me.RaisePropertyChanged("nomVoie")
            End Set
        End Property

        <XmlElement(Order:=7)>
        Public Property mentionDistribution() As String
            Get
                Return Me.mentionDistributionField
            End Get
            Set
                Me.mentionDistributionField = value
                Me.RaisePropertyChanged("mentionDistribution")
            End Set
        End Property

        ''' <summary>
        ''' Kept as a String, so leading zeros survive and no format check is made.
        ''' </summary>
        <XmlElement(Order:=8)>
        Public Property codePostal() As String
            Get
                Return Me.codePostalField
            End Get
            Set
                Me.codePostalField = value
                Me.RaisePropertyChanged("codePostal")
            End Set
        End Property

        <XmlElement(Order:=9)>
        Public Property commune() As String
            Get
                Return Me.communeField
            End Get
            Set
                Me.communeField = value
                Me.RaisePropertyChanged("commune")
            End Set
        End Property

        ''' <summary>
        ''' codePays is the last child; a new address element needs Order 11 or above to append
        ''' without reshuffling the existing ones.
        ''' </summary>
        <XmlElement(Order:=10)>
        Public Property codePays() As String
            Get
                Return Me.codePaysField
            End Get
            Set
                Me.codePaysField = value
                Me.RaisePropertyChanged("codePays")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:beneficiaire")>
    Partial Public Class Telecommunication_SI_INFOMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' One Type and Numero pair per instance; MedecinTraitant_SI_INFOMT holds a single Telecom,
        ''' not a list.
        ''' </summary>
        Private typeField As String
        Private numeroField As String

        ''' <summary>
        ''' Type precedes Numero in the XML because of Order 0 and 1.
        ''' </summary>
        <XmlElement(Order:=0)>
        Public Property Type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                Me.RaisePropertyChanged("Type")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
                Me.RaisePropertyChanged("Numero")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:beneficiaire")>
    Partial Public Class IdentiteStringRef_SI_INFOMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Same shape as IdentiteStringRef but bound to the beneficiaire namespace, so one can't
        ''' stand in for the other without changing the XML namespace of the output.
        ''' </summary>
        Private rField As String
        Private valueField As String

        <XmlAttribute()>
        Public Property R() As String
            Get
                Return Me.rField
            End Get
            Set
                Me.rField = value
                Me.RaisePropertyChanged("R")
            End Set
        End Property

        ''' <summary>
        ''' Text content of each Identifiant element, with R as its attribute.
        ''' </summary>
        <XmlText()>
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:beneficiaire")>
    Partial Public Class MedecinTraitant_SI_INFOMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Each array entry becomes its own Identifiant element directly under the parent, with no
        ''' wrapper; a Nothing or empty array writes no Identifiant element at all.
        ''' </summary>
        Private identifiantField() As IdentiteStringRef_SI_INFOMT
        Private nomUsageField As String
        Private prenomField As String
        Private telecomField As Telecommunication_SI_INFOMT
        Private adresseField As Adresse_SI_INFOMT

        ''' <summary>
        ''' The explicit name keeps each item's tag as Identifiant even if the property is later
        ''' renamed.
        ''' </summary>
        <XmlElement("Identifiant", Order:=0)>
        Public Property Identifiant() As IdentiteStringRef_SI_INFOMT()
            Get
                Return Me.identifiantField
            End Get
            Set
                ' Replacing the whole array raises PropertyChanged, but changing an item inside it
                ' does not, since the array itself doesn't notify.
                Me.identifiantField = value
                Me.RaisePropertyChanged("Identifiant")
            End Set
        End Property

        ''' <summary>
        ''' The brackets only escape the identifier; the XML element is still NomUsage.
        ''' </summary>
        <XmlElement(Order:=1)>
        Public Property [NomUsage]() As String
            Get
                Return Me.nomUsageField
            End Get
            Set
                Me.nomUsageField = value
                Me.RaisePropertyChanged("NomUsage")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property [Prenom]() As String
            Get
                Return Me.prenomField
            End Get
            Set
                Me.prenomField = value
                Me.RaisePropertyChanged("Prenom")
            End Set
        End Property

        ''' <summary>
        ''' Telecom and Adresse are nested objects whose own PropertyChanged events don't bubble up,
        ''' so a change inside them isn't reported by this class.
        ''' </summary>
        <XmlElement(Order:=3)>
        Public Property Telecom() As Telecommunication_SI_INFOMT
            Get
                Return Me.telecomField
            End Get
            Set
                Me.telecomField = value
                Me.RaisePropertyChanged("Telecom")
            End Set
        End Property

        <XmlElement(Order:=4)>
        Public Property Adresse() As Adresse_SI_INFOMT
            Get
                Return Me.adresseField
            End Get
            Set
                Me.adresseField = value
                Me.RaisePropertyChanged("Adresse")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <Serializable()>
    <System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9032.0")>
    <DebuggerStepThrough()>
    <DesignerCategory("code")>
    <XmlType([Namespace]:="urn:siram:beneficiaire")>
    Partial Public Class Couverture_SI_INFOMT
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Three coverage codes kept as strings with no validation, written in the order
        ''' GrandRegime, Organisme, EntiteGestion.
        ''' </summary>
        Private grandRegimeField As String
        Private organismeField As String
        Private entiteGestionField As String

        <XmlElement(Order:=0)>
        Public Property GrandRegime() As String
            Get
                Return Me.grandRegimeField
            End Get
            Set
                Me.grandRegimeField = value
                Me.RaisePropertyChanged("GrandRegime")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property Organisme() As String
            Get
                Return Me.organismeField
            End Get
            Set
                Me.organismeField = value
                Me.RaisePropertyChanged("Organisme")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property EntiteGestion() As String
            Get
                Return Me.entiteGestionField
            End Get
            Set
                Me.entiteGestionField = value
                Me.RaisePropertyChanged("EntiteGestion")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' As in the other classes, each setter above raises this with its literal property name
        ''' after storing the value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
