Option Strict Off
Option Explicit On

Namespace ServiceAUTH_APCV
    
    ''' <summary>
    ''' Context block in its own namespace: Id, Temps, Emetteur and COUVERTURE are written as child
    ''' elements in that order, and Version as an attribute of the ContexteBAM element itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
    Public Class ContexteBAM
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private idField As String
        
        ''' <summary>
        ''' Date is a value type, so Temps is always written, even when never set; it is then
        ''' written as Date.MinValue, 0001-01-01T00:00:00.
        ''' </summary>
        Private tempsField As Date
        
        Private emetteurField As String
        
        Private cOUVERTUREField As Couverture
        
        Private versionField As String
        
        ''' <summary>
        ''' The Order values fix the element sequence 0 to 3; once one element member of a type has
        ''' an Order, XmlSerializer requires it on all of them, so a new element needs the next
        ''' number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                ' Every setter assigns first and raises the event second, with no equality check,
                ' so setting the same value twice notifies twice.
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Temps() As Date
            Get
                Return Me.tempsField
            End Get
            Set
                Me.tempsField = value
                Me.RaisePropertyChanged("Temps")
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as free text; the serializer neither trims nor checks it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Emetteur() As String
            Get
                Return Me.emetteurField
            End Get
            Set
                Me.emetteurField = value
                Me.RaisePropertyChanged("Emetteur")
            End Set
        End Property
        
        ''' <summary>
        ''' The element name comes from the property name as written, in upper case, and holds a
        ''' Couverture; Nothing leaves the element out, and reading a document without it leaves
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property COUVERTURE() As Couverture
            Get
                Return Me.cOUVERTUREField
            End Get
            Set
                Me.cOUVERTUREField = value
                Me.RaisePropertyChanged("COUVERTURE")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute only when not Nothing; unlike the version fields of the request
        ''' body types, this one starts with no value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("Version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent with no subscriber does nothing, so the class works without any handler
        ''' attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Nested under ContexteBAM: three string elements, then ASSURE and BENEFICIAIRE sub-elements,
    ''' in Order 0 to 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
    Public Class Couverture
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' GrandRegime, Organisme and CodeCentre are kept as text, so a value such as '01' keeps
        ''' its leading zero, which a numeric type would drop to 1.
        ''' </summary>
        Private grandRegimeField As String
        
        Private organismeField As String
        
        Private codeCentreField As String
        
        ''' <summary>
        ''' An object reference; when Nothing, the ASSURE element is not written, and it stays
        ''' Nothing after reading a document that lacks it.
        ''' </summary>
        Private aSSUREField As Assure
        
        ''' <summary>
        ''' Same rule as ASSURE: Nothing means no BENEFICIAIRE element.
        ''' </summary>
        Private bENEFICIAIREField As Beneficiaire
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property GrandRegime() As String
            Get
                Return Me.grandRegimeField
            End Get
            Set
                Me.grandRegimeField = value
                Me.RaisePropertyChanged("GrandRegime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Organisme() As String
            Get
                Return Me.organismeField
            End Get
            Set
                Me.organismeField = value
                Me.RaisePropertyChanged("Organisme")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property CodeCentre() As String
            Get
                Return Me.codeCentreField
            End Get
            Set
                Me.codeCentreField = value
                Me.RaisePropertyChanged("CodeCentre")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property ASSURE() As Assure
            Get
                Return Me.aSSUREField
            End Get
            Set
                Me.aSSUREField = value
                Me.RaisePropertyChanged("ASSURE")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property BENEFICIAIRE() As Beneficiaire
            Get
                Return Me.bENEFICIAIREField
            End Get
            Set
                Me.bENEFICIAIREField = value
                Me.RaisePropertyChanged("BENEFICIAIRE")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps one NIR under a child element named Id, so the output nests as ASSURE, then Id, then
    ''' Num and Cle.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
    Public Class Assure
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private idField As NIR
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As NIR
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Two string elements, Num then Cle; the serializer checks neither their length nor their
    ''' characters, so any check has to happen before serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
    Public Class NIR
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private numField As String
        
        Private cleField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Num() As String
            Get
                Return Me.numField
            End Get
            Set
                Me.numField = value
                Me.RaisePropertyChanged("Num")
            End Set
        End Property
        
        ''' <summary>
        ''' Cle is a separate string from Num, so the two are set and read independently.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                Me.cleField = value
                Me.RaisePropertyChanged("Cle")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Nir, DateNai and Rang in Order 0 to 2; Nir here is a NIRCertifie, which adds an optional
    ''' certification date to Num and Cle.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
    Public Class Beneficiaire
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private nirField As NIRCertifie
        
        ''' <summary>
        ''' DateNai is a string rather than a Date, so its text is written and read exactly as
        ''' given, never parsed or reformatted.
        ''' </summary>
        Private dateNaiField As String
        
        ''' <summary>
        ''' Rang is text as well, so a value such as '01' keeps its leading zero.
        ''' </summary>
        Private rangField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nir() As NIRCertifie
            Get
                Return Me.nirField
            End Get
            Set
                Me.nirField = value
                Me.RaisePropertyChanged("Nir")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property DateNai() As String
            Get
                Return Me.dateNaiField
            End Get
            Set
                Me.dateNaiField = value
                Me.RaisePropertyChanged("DateNai")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Rang() As String
            Get
                Return Me.rangField
            End Get
            Set
                Me.rangField = value
                Me.RaisePropertyChanged("Rang")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same Num and Cle elements as NIR, followed by a certification date that appears only when
    ''' DateCertificationSpecified is True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:siram:bam:ctxbam")>  _
    Public Class NIRCertifie
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private numField As String
        
        Private cleField As String
        
        ''' <summary>
        ''' Defaults to Date.MinValue; that value is never written unless the Specified flag is also
        ''' set.
        ''' </summary>
        Private dateCertificationField As Date
        
        Private dateCertificationSpecifiedField As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Num() As String
            Get
                Return Me.numField
            End Get
            Set
                Me.numField = value
                Me.RaisePropertyChanged("Num")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Cle() As String
            Get
                Return Me.cleField
            End Get
            Set
                Me.cleField = value
                Me.RaisePropertyChanged("Cle")
            End Set
        End Property
        
        ''' <summary>
        ''' DataType date writes only the yyyy-MM-dd part of the value and drops the time of day;
        ''' reading gives a Date at midnight.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=2)>  _
        Public Property DateCertification() As Date
            Get
                Return Me.dateCertificationField
            End Get
            Set
                Me.dateCertificationField = value
                Me.RaisePropertyChanged("DateCertification")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer pairs this flag with DateCertification by name: the date element is
        ''' written only when the flag is True, and reading a document that contains it sets the
        ''' flag to True. Setting the date alone writes nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateCertificationSpecified() As Boolean
            Get
                Return Me.dateCertificationSpecifiedField
            End Get
            Set
                ' Changing the flag raises its own PropertyChanged, separate from the date's.
                Me.dateCertificationSpecifiedField = value
                Me.RaisePropertyChanged("DateCertificationSpecified")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
