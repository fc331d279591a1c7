' Plain data classes that XmlSerializer maps to and from the XML of a signing exchange. They nest
' into one tree: a response object carries a status and a SignatureFacture holding two signature
' byte arrays, and beneficiary, organisation, summary and line-item objects describe the invoice
' data. Each property setter stores the value and then raises PropertyChanged with the property's
' own name, so a bound view stays in step with the data. Element properties carry an Order index,
' which fixes the sequence the serializer writes and expects when reading. The classes hold no
' logic between them, so checking values and computing totals is left to whatever code fills them
' in.
Namespace ServiceSignAPCV
    
    ''' <summary>
    ''' Holds a string that is written as the text content of its XML element, plus an R attribute
    ''' on that same element. For example, R set to "x" and Value set to "y" gives an element with
    ''' attribute R="x" and inner text y. The element's own name comes from the property that refers
    ''' to it, such as LOGICIEL.IDAM.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class IdentiteStringRef
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing field for R; Nothing means the R attribute is left off when serializing.
        ''' </summary>
        Private rField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' Written as an XML attribute rather than a child element, so it takes no part in element
        ''' ordering.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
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
        ''' XmlText makes this the element's character content, so the class can have no child
        ''' elements. A Nothing value gives an empty element.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers attach here. VB keeps the delegate in the hidden field PropertyChangedEvent,
        ''' which RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter calls this, even when the new value equals the old one, so listeners can
        ''' get a notification with no real change.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local first so that a handler removed on another thread
            ' between the test and the call cannot leave a null delegate to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the event field is Nothing and nothing is raised.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Software identification block in the same XML namespace as IdentiteStringRef, which is a
    ''' separate namespace from the signature types further down. Its four child elements must
    ''' appear in the order IDAM, Version, Instance, Nom.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
    Public Class LOGICIEL
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Reference to a nested object; replacing IDAM raises a notification here, but edits made
        ''' inside the IdentiteStringRef raise only that object's own event.
        ''' </summary>
        Private iDAMField As IdentiteStringRef
        
        Private versionField As String
        
        Private instanceField As String
        
        Private nomField As String
        
        ''' <summary>
        ''' Order 0: this element comes first, and a reader given elements out of this order may
        ''' skip or reject them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property IDAM() As IdentiteStringRef
            Get
                Return Me.iDAMField
            End Get
            Set
                Me.iDAMField = value
                Me.RaisePropertyChanged("IDAM")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Instance() As String
            Get
                Return Me.instanceField
            End Get
            Set
                Me.instanceField = value
                Me.RaisePropertyChanged("Instance")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3, the last child element; any new element added to this class needs an Order
        ''' index that keeps the sequence intended for the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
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
        ''' Same notification pattern as in IdentiteStringRef; each class declares its own event and
        ''' raiser because they share no base class other than Object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Signature pair for one invoice, in the signature XML namespace. The two byte arrays travel
    ''' as base64 text, and the occurrence attribute tells entries of this type apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class SignatureFactureType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the array reference it is given, with no copy, so a caller who changes the array
        ''' later changes this object's content and no PropertyChanged is raised.
        ''' </summary>
        Private signatureFSEField() As Byte
        
        Private signatureDREField() As Byte
        
        Private occurrenceField As String
        
        ''' <summary>
        ''' base64Binary means the bytes are written as base64 text inside the element and decoded
        ''' back to a Byte array on reading. A Nothing array leaves the element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Order:=0)>  _
        Public Property SignatureFSE() As Byte()
            Get
                Return Me.signatureFSEField
            End Get
            Set
                Me.signatureFSEField = value
                Me.RaisePropertyChanged("SignatureFSE")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 puts this element after SignatureFSE. Both use the same base64 handling.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Order:=1)>  _
        Public Property SignatureDRE() As Byte()
            Get
                Return Me.signatureDREField
            End Get
            Set
                Me.signatureDREField = value
                Me.RaisePropertyChanged("SignatureDRE")
            End Set
        End Property
        
        ''' <summary>
        ''' Declared positiveInteger in the XML schema sense but held as a String, so this class
        ''' does no numeric parsing or range check; a value such as "1" passes through as text.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="positiveInteger")>  _
        Public Property occurrence() As String
            Get
                Return Me.occurrenceField
            End Get
            Set
                Me.occurrenceField = value
                Me.RaisePropertyChanged("occurrence")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Top-level response object: a status element followed by the signature block, with version,
    ''' horodatage and ID written as attributes on the same element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class SignerVitaleRepType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized first (Order 0) as a child element of type CodeStatutSignerVitaleType.
        ''' </summary>
        Private codeStatutField As CodeStatutSignerVitaleType
        
        Private signatureFactureField As SignatureFactureType
        
        ''' <summary>
        ''' Set to "1.0" when the object is constructed. XmlSerializer also creates the object
        ''' through the default constructor, so on reading the value stays "1.0" when the attribute
        ''' is absent and is replaced when it is present.
        ''' </summary>
        Private versionField As String = "1.0"
        
        ''' <summary>
        ''' Date is a value type, so this attribute is always written. An object that was never
        ''' given a time stamp writes Date.MinValue rather than leaving the attribute off.
        ''' </summary>
        Private horodatageField As Date
        
        Private idField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CodeStatut() As CodeStatutSignerVitaleType
            Get
                Return Me.codeStatutField
            End Get
            Set
                Me.codeStatutField = value
                Me.RaisePropertyChanged("CodeStatut")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property SignatureFacture() As SignatureFactureType
            Get
                Return Me.signatureFactureField
            End Get
            Set
                Me.signatureFactureField = value
                Me.RaisePropertyChanged("SignatureFacture")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
        
        ''' <summary>
        ''' A Date written as an attribute keeps both date and time, in contrast to the DataType
        ''' "date" elements in PrestationType and ResumeType.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property horodatage() As Date
            Get
                Return Me.horodatageField
            End Get
            Set
                Me.horodatageField = value
                Me.RaisePropertyChanged("horodatage")
            End Set
        End Property
        
        ''' <summary>
        ''' DataType "ID" marks the attribute as an XML ID, which must be unique within the document
        ''' and follow XML name rules, so a value that starts with a digit is not a valid ID.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="ID")>  _
        Public Property ID() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same delegate-copy pattern as the other classes: read the event field once, test it,
        ''' then call through the local copy.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' One line item of an invoice, used only as an entry of ResumeType.ListePrestation. It has
    ''' three elements in fixed order: execution date, act code and amount.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class PrestationType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Date is never Nothing, so an unset date is written as the minimum date rather than
        ''' being omitted.
        ''' </summary>
        Private dateExecutionField As Date
        
        Private codeActeField As String
        
        Private montantField As String
        
        ''' <summary>
        ''' DataType "date" writes only the calendar date. For example, 15 March at 14:30 is written
        ''' as the date alone, and the time of day is lost on a round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=0)>  _
        Public Property DateExecution() As Date
            Get
                Return Me.dateExecutionField
            End Get
            Set
                Me.dateExecutionField = value
                Me.RaisePropertyChanged("DateExecution")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CodeActe() As String
            Get
                Return Me.codeActeField
            End Get
            Set
                Me.codeActeField = value
                Me.RaisePropertyChanged("CodeActe")
            End Set
        End Property
        
        ''' <summary>
        ''' The amount is kept as a String, so its number format and decimal separator pass through
        ''' as given and this class performs no arithmetic or rounding.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Montant() As String
            Get
                Return Me.montantField
            End Get
            Set
                Me.montantField = value
                Me.RaisePropertyChanged("Montant")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Invoice summary: date, number, total, amount paid and the line items, serialized in that
    ''' order. MontantTotalFacture is not derived from the Prestation amounts here, so keeping the
    ''' two consistent is up to the code that fills the object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class ResumeType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as a date only, like PrestationType.DateExecution, so any time part is dropped.
        ''' </summary>
        Private dateFactureField As Date
        
        Private numeroFactureField As String
        
        Private montantTotalFactureField As String
        
        Private montantPayeField As String
        
        ''' <summary>
        ''' Array of line items. Nothing and an empty array are not the same when written, as the
        ''' ListePrestation property shows.
        ''' </summary>
        Private listePrestationField() As PrestationType
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=0)>  _
        Public Property DateFacture() As Date
            Get
                Return Me.dateFactureField
            End Get
            Set
                Me.dateFactureField = value
                Me.RaisePropertyChanged("DateFacture")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property NumeroFacture() As String
            Get
                Return Me.numeroFactureField
            End Get
            Set
                Me.numeroFactureField = value
                Me.RaisePropertyChanged("NumeroFacture")
            End Set
        End Property
        
        ''' <summary>
        ''' Held as text like Montant, so totals are not checked against the line items.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property MontantTotalFacture() As String
            Get
                Return Me.montantTotalFactureField
            End Get
            Set
                Me.montantTotalFactureField = value
                Me.RaisePropertyChanged("MontantTotalFacture")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property MontantPaye() As String
            Get
                Return Me.montantPayeField
            End Get
            Set
                Me.montantPayeField = value
                Me.RaisePropertyChanged("MontantPaye")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray wraps the items in a ListePrestation element with one Prestation child per
        ''' entry. A Nothing array omits the wrapper entirely, while an empty array writes an empty
        ''' wrapper. IsNullable false means no xsi:nil marker is written for null entries.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=4),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Prestation", IsNullable:=false)>  _
        Public Property ListePrestation() As PrestationType()
            Get
                Return Me.listePrestationField
            End Get
            Set
                Me.listePrestationField = value
                Me.RaisePropertyChanged("ListePrestation")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries a single identifier as the numeroAMC attribute, so the element it maps to has no
    ''' content of its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class OrganismeAMCType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private numeroAMCField As String
        
        ''' <summary>
        ''' Stored as text with no format check; Nothing leaves the attribute off.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property numeroAMC() As String
            Get
                Return Me.numeroAMCField
            End Get
            Set
                Me.numeroAMCField = value
                Me.RaisePropertyChanged("numeroAMC")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Three identifying codes, all written as attributes of one element, so their order within the
    ''' element carries no meaning.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class OrganismeAMOType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Each code is a String, which keeps any leading zeros that a numeric type would drop.
        ''' </summary>
        Private codeRegimeField As String
        
        Private codeCaisseField As String
        
        Private codeCentreField As String
        
        ''' <summary>
        ''' XmlAttribute with no name given, so the attribute name matches the property name, with
        ''' the same lower-case first letter.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeRegime() As String
            Get
                Return Me.codeRegimeField
            End Get
            Set
                Me.codeRegimeField = value
                Me.RaisePropertyChanged("codeRegime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeCaisse() As String
            Get
                Return Me.codeCaisseField
            End Get
            Set
                Me.codeCaisseField = value
                Me.RaisePropertyChanged("codeCaisse")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property codeCentre() As String
            Get
                Return Me.codeCentreField
            End Get
            Set
                Me.codeCentreField = value
                Me.RaisePropertyChanged("codeCentre")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Person-level block: two name forms, first name, NIRCertifie, then the two organisation
    ''' references, serialized in that order. Every member is a reference type, so any of them left
    ''' as Nothing is simply omitted from the output.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Class BeneficiaireType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nomUsageField As String
        
        Private nomFamilleField As String
        
        Private prenomField As String
        
        ''' <summary>
        ''' Holds an NIRType reference as given; its inner fields are serialized through that type's
        ''' own mapping.
        ''' </summary>
        Private nIRCertifieField As NIRType
        
        Private organismeAMOField As OrganismeAMOType
        
        Private organismeAMCField As OrganismeAMCType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NomUsage() As String
            Get
                Return Me.nomUsageField
            End Get
            Set
                Me.nomUsageField = value
                Me.RaisePropertyChanged("NomUsage")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property NomFamille() As String
            Get
                Return Me.nomFamilleField
            End Get
            Set
                Me.nomFamilleField = value
                Me.RaisePropertyChanged("NomFamille")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Prenom() As String
            Get
                Return Me.prenomField
            End Get
            Set
                Me.prenomField = value
                Me.RaisePropertyChanged("Prenom")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3 puts this element between Prenom and OrganismeAMO, and that position must be
        ''' kept when reading documents produced elsewhere.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property NIRCertifie() As NIRType
            Get
                Return Me.nIRCertifieField
            End Get
            Set
                Me.nIRCertifieField = value
                Me.RaisePropertyChanged("NIRCertifie")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property OrganismeAMO() As OrganismeAMOType
            Get
                Return Me.organismeAMOField
            End Get
            Set
                Me.organismeAMOField = value
                Me.RaisePropertyChanged("OrganismeAMO")
            End Set
        End Property
        
        ''' <summary>
        ''' Last element (Order 5); an OrganismeAMCType whose numeroAMC is Nothing still produces an
        ''' empty element, while a Nothing reference produces none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property OrganismeAMC() As OrganismeAMCType
            Get
                Return Me.organismeAMCField
            End Get
            Set
                Me.organismeAMCField = value
                Me.RaisePropertyChanged("OrganismeAMC")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same raiser as the other classes. Changes inside the nested organisation or NIRCertifie
        ''' objects go through their own events, not through this one.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
