' Defines the XML shapes for the namespace urn:ir:e_prescr_inf_exec: a header with a lot number,
' creation date and invoice count; an invoice that wraps one header; and several line-item shapes.
' XmlSerializer reads and writes each class through its public properties, in the sequence fixed
' by their Order values, while the private fields hold the state. Every setter stores its value
' and then calls the class's own RaisePropertyChanged, so subscribers hear of each change as it
' happens. The line shapes each carry an id, an execution detail code and text, and a comment,
' with one of them also adding a nested element and a renewal count. No property checks its input,
' and each accepts Nothing.
Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization

Namespace ePrescriptionService
    
    ''' <summary>
    ''' The header shape, nested inside FACTURE_SE_ARCONSEPRESCR_INF_EXEC. The attributes put its
    ''' XML type in the urn:ir:e_prescr_inf_exec namespace, let the debugger step over its members,
    ''' and mark it Serializable for runtime serialization as well as XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class FACTUREENVELOPPETECHNIQUE_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order values 0, 1 and 2 fix the element sequence as NumeroLot, DateCreationLot,
        ''' NombreFacture. XmlSerializer requires an Order on every element member once any member
        ''' has one, so a new element here needs Order 3.
        ''' </summary>
        Private numeroLotField As String
        
        ''' <summary>
        ''' Date is a value type, so this field is never Nothing. A fresh instance holds
        ''' Date.MinValue until it is set, which is why a separate flag decides whether the date is
        ''' written at all.
        ''' </summary>
        Private dateCreationLotField As Date
        
        ''' <summary>
        ''' Defaults to False, so a new header leaves out the date element until a caller sets
        ''' DateCreationLotSpecified to True.
        ''' </summary>
        Private dateCreationLotFieldSpecified As Boolean
        
        ''' <summary>
        ''' Mapped to xs:integer, which has no fixed size, so the count is kept as text. Nothing
        ''' here checks that the text is numeric.
        ''' </summary>
        Private nombreFactureField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NumeroLot() As String
            Get
                ' No ElementName is given, so the XML element name comes from the property name.
                ' Renaming this property changes the element it reads and writes.
                Return Me.numeroLotField
            End Get
            Set
                ' The field is assigned before the event fires, so handlers that read NumeroLot
                ' see the new value. The event fires even when the value is unchanged, because no
                ' comparison is made.
                Me.numeroLotField = value
                Me.RaisePropertyChanged("NumeroLot")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", Order:=1)>  _
        Public Property DateCreationLot() As Date
            Get
                ' With DataType date, XmlSerializer writes only the calendar part in yyyy-MM-dd
                ' form. A value with a time of day loses that time when written and comes back at
                ' midnight when read.
                Return Me.dateCreationLotField
            End Get
            Set
                ' Setting the date does not touch DateCreationLotSpecified. A caller who sets only
                ' this property still gets a header with no date element.
                Me.dateCreationLotField = value
                Me.RaisePropertyChanged("DateCreationLot")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateCreationLotSpecified() As Boolean
            Get
                ' XmlIgnore keeps this flag out of the XML. XmlSerializer instead finds it by the
                ' Specified suffix: it writes DateCreationLot only when the flag is True, and sets
                ' the flag to True when it reads that element.
                Return Me.dateCreationLotFieldSpecified
            End Get
            Set
                Me.dateCreationLotFieldSpecified = value
                ' Raises a change under the flag's own name, separate from the notice the date
                ' setter raises. Toggling the flag alone therefore tells listeners nothing about
                ' the date value.
                Me.RaisePropertyChanged("DateCreationLotSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=2)>  _
        Public Property NombreFacture() As String
            Get
                Return Me.nombreFactureField
            End Get
            Set
                ' Any text is stored as given. A value that is not a valid xs:integer passes
                ' through here unnoticed.
                Me.nombreFactureField = value
                Me.RaisePropertyChanged("NombreFacture")
            End Set
        End Property
        
        ''' <summary>
        ''' VB backs this event with a hidden field named PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly. AddHandler and RemoveHandler change what that field
        ''' holds.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter calls this with its property name as a string literal. The string must
        ''' match the property name exactly, or listeners that filter by name miss the change, so
        ''' renaming a property means updating its literal too.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied into a local first. If a handler is removed on another thread
            ' between the check and the call, the code still invokes the captured copy rather than
            ' a field that has become Nothing.
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the field is Nothing and no event is raised, which is the usual
            ' case while XmlSerializer fills an instance.
            If (Not (propertyChanged1) Is Nothing) Then
                ' Handlers run synchronously on the setter's thread, in the order they were added.
                ' If one throws, later handlers are skipped and the exception leaves the setter
                ' after the field has already changed.
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class FACTURE_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The invoice shape: an invoice number followed by one nested header, at Order 0 and 1.
        ''' Numero is plain text with no integer DataType, unlike the counts and ids elsewhere here.
        ''' </summary>
        Private numeroField As String
        
        ''' <summary>
        ''' The header is held by reference. Changes to the header's own properties raise the
        ''' header's PropertyChanged, not this class's, so a listener on the invoice hears only when
        ''' the whole header is replaced.
        ''' </summary>
        Private fACTUREENVELOPPETECHNIQUEField As FACTUREENVELOPPETECHNIQUE_SE_ARCONSEPRESCR_INF_EXEC
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                ' When Numero is Nothing, XmlSerializer writes no Numero element, since the
                ' element is not marked nullable.
                Me.numeroField = value
                Me.RaisePropertyChanged("Numero")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property FACTUREENVELOPPETECHNIQUE() As FACTUREENVELOPPETECHNIQUE_SE_ARCONSEPRESCR_INF_EXEC
            Get
                Return Me.fACTUREENVELOPPETECHNIQUEField
            End Get
            Set
                ' Assigning Nothing raises the change and makes XmlSerializer omit the nested
                ' header element entirely on the next write.
                Me.fACTUREENVELOPPETECHNIQUEField = value
                Me.RaisePropertyChanged("FACTUREENVELOPPETECHNIQUE")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same copy-then-invoke step as in the header class. Each class keeps its own event
            ' and its own handler list, so subscribing to one instance hears nothing from another.
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged1) Is Nothing) Then
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class LIGORTHOPTISTE_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A line-item shape whose elements are, in order, Id, CodeDetailExecution, DetailExecution
        ''' and CommentairePS. Five classes here share this exact layout but are distinct XML types,
        ''' so an instance of one cannot stand in for another.
        ''' </summary>
        Private idField As String
        
        Private codeDetailExecutionField As String
        
        Private detailExecutionField As String
        
        Private commentairePSField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>  _
        Public Property Id() As String
            Get
                ' Id maps to xs:integer but is kept as a String, so its text is read and written
                ' exactly as stored, with no conversion through a fixed-width number.
                Return Me.idField
            End Get
            Set
                ' Setting Id to Nothing makes XmlSerializer leave out the Id element, because no
                ' element here is marked nullable.
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CodeDetailExecution() As String
            Get
                Return Me.codeDetailExecutionField
            End Get
            Set
                ' The code and its text in DetailExecution are set independently. Nothing links
                ' them, so either can be written or omitted without the other.
                Me.codeDetailExecutionField = value
                Me.RaisePropertyChanged("CodeDetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property DetailExecution() As String
            Get
                Return Me.detailExecutionField
            End Get
            Set
                Me.detailExecutionField = value
                Me.RaisePropertyChanged("DetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CommentairePS() As String
            Get
                Return Me.commentairePSField
            End Get
            Set
                ' The comment is free text with no length or content limit in this class.
                Me.commentairePSField = value
                Me.RaisePropertyChanged("CommentairePS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged1) Is Nothing) Then
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class LIGORTHOPHONISTE_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same four-element layout and Order values as LIGORTHOPTISTE_SE_ARCONSEPRESCR_INF_EXEC,
        ''' but nothing is shared between them. An element added to one class must be added
        ''' separately to each other class that should carry it.
        ''' </summary>
        Private idField As String
        
        Private codeDetailExecutionField As String
        
        Private detailExecutionField As String
        
        Private commentairePSField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                ' The setter raises the change under the literal "Id". The same name is used in
                ' every line shape, so a handler shared across classes must check the sender to
                ' tell them apart.
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CodeDetailExecution() As String
            Get
                Return Me.codeDetailExecutionField
            End Get
            Set
                Me.codeDetailExecutionField = value
                Me.RaisePropertyChanged("CodeDetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property DetailExecution() As String
            Get
                Return Me.detailExecutionField
            End Get
            Set
                ' Assigning the value already held still raises PropertyChanged, since the setter
                ' stores and notifies without comparing.
                Me.detailExecutionField = value
                Me.RaisePropertyChanged("DetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CommentairePS() As String
            Get
                Return Me.commentairePSField
            End Get
            Set
                Me.commentairePSField = value
                Me.RaisePropertyChanged("CommentairePS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged1) Is Nothing) Then
                ' The sender passed to handlers is this instance, so one handler subscribed to
                ' several line items can tell which one changed.
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class LIGPEDICURE_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Fields are independent per instance. A new instance holds Nothing in all four, so
        ''' XmlSerializer writes an empty element for the line itself with no child elements.
        ''' </summary>
        Private idField As String
        
        Private codeDetailExecutionField As String
        
        Private detailExecutionField As String
        
        Private commentairePSField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                ' Id is stored before the notice is raised, so a handler that reads other
                ' properties sees this change together with whatever was set earlier.
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CodeDetailExecution() As String
            Get
                Return Me.codeDetailExecutionField
            End Get
            Set
                Me.codeDetailExecutionField = value
                Me.RaisePropertyChanged("CodeDetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property DetailExecution() As String
            Get
                Return Me.detailExecutionField
            End Get
            Set
                Me.detailExecutionField = value
                Me.RaisePropertyChanged("DetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CommentairePS() As String
            Get
                Return Me.commentairePSField
            End Get
            Set
                ' Like every setter here, this raises one event per assignment. Filling all four
                ' properties in turn produces four separate notices.
                Me.commentairePSField = value
                Me.RaisePropertyChanged("CommentairePS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged1) Is Nothing) Then
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class LIGINFIRMIER_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Element order is Id, CodeDetailExecution, DetailExecution, CommentairePS, at Order 0 to
        ''' 3. The sequence is part of the XML shape, so reordering these attributes changes what is
        ''' written.
        ''' </summary>
        Private idField As String
        
        Private codeDetailExecutionField As String
        
        Private detailExecutionField As String
        
        Private commentairePSField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CodeDetailExecution() As String
            Get
                Return Me.codeDetailExecutionField
            End Get
            Set
                ' The value is stored as a plain String. No list of allowed codes is enforced in
                ' this class.
                Me.codeDetailExecutionField = value
                Me.RaisePropertyChanged("CodeDetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property DetailExecution() As String
            Get
                Return Me.detailExecutionField
            End Get
            Set
                Me.detailExecutionField = value
                Me.RaisePropertyChanged("DetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CommentairePS() As String
            Get
                Return Me.commentairePSField
            End Get
            Set
                Me.commentairePSField = value
                Me.RaisePropertyChanged("CommentairePS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged1) Is Nothing) Then
                ' A handler that sets another property on this instance from inside the event
                ' raises a nested notice before the outer call returns.
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class LIGBIO_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Differs from the other line shapes: the nested lOINCBIO element comes first at Order 0.
        ''' That pushes Id, NbRenouv, CodeDetailExecution, DetailExecution and CommentairePS to
        ''' Order 1 through 5.
        ''' </summary>
        Private lOINCBIOField As LIGBIO_lOINCBIO
        
        Private idField As String
        
        ''' <summary>
        ''' NbRenouv also maps to xs:integer and is held as text. As with Id, any text is stored as
        ''' given.
        ''' </summary>
        Private nbRenouvField As String
        
        Private codeDetailExecutionField As String
        
        Private detailExecutionField As String
        
        Private commentairePSField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property lOINCBIO() As LIGBIO_lOINCBIO
            Get
                Return Me.lOINCBIOField
            End Get
            Set
                ' The property keeps its lowercase first letter, and since the element name comes
                ' from the property name, the XML element is lOINCBIO. The event string matches
                ' that casing.
                Me.lOINCBIOField = value
                Me.RaisePropertyChanged("lOINCBIO")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=1)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=2)>  _
        Public Property NbRenouv() As String
            Get
                Return Me.nbRenouvField
            End Get
            Set
                ' NbRenouv sits between Id and the detail code in the element sequence, so it must
                ' keep Order 2 for the later elements to stay at 3 to 5.
                Me.nbRenouvField = value
                Me.RaisePropertyChanged("NbRenouv")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CodeDetailExecution() As String
            Get
                Return Me.codeDetailExecutionField
            End Get
            Set
                Me.codeDetailExecutionField = value
                Me.RaisePropertyChanged("CodeDetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property DetailExecution() As String
            Get
                Return Me.detailExecutionField
            End Get
            Set
                Me.detailExecutionField = value
                Me.RaisePropertyChanged("DetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property CommentairePS() As String
            Get
                Return Me.commentairePSField
            End Get
            Set
                Me.commentairePSField = value
                Me.RaisePropertyChanged("CommentairePS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged1) Is Nothing) Then
                ' The same notification pattern as the other shapes; it reads this class's own
                ' hidden event field.
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ir:e_prescr_inf_exec")>  _
    Public Class LIGKINE_SE_ARCONSEPRESCR_INF_EXEC
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The last of the five four-element line shapes. Its Order values 0 to 3 match the other
        ''' four, so appending an element here means giving it Order 4.
        ''' </summary>
        Private idField As String
        
        Private codeDetailExecutionField As String
        
        Private detailExecutionField As String
        
        Private commentairePSField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                ' The new Id is stored before the event, and an Id of Nothing is accepted without
                ' complaint.
                Me.idField = value
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property CodeDetailExecution() As String
            Get
                Return Me.codeDetailExecutionField
            End Get
            Set
                Me.codeDetailExecutionField = value
                Me.RaisePropertyChanged("CodeDetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property DetailExecution() As String
            Get
                Return Me.detailExecutionField
            End Get
            Set
                Me.detailExecutionField = value
                Me.RaisePropertyChanged("DetailExecution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property CommentairePS() As String
            Get
                Return Me.commentairePSField
            End Get
            Set
                Me.commentairePSField = value
                Me.RaisePropertyChanged("CommentairePS")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged1 As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged1) Is Nothing) Then
                ' The event argument carries only the property name, not the old or new value.
                ' Handlers must read the property again to learn what changed.
                propertyChanged1(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
