' Defines the request payloads for the full-text search, move and update operations, and a WCF
' client proxy that sends these and other operation requests to a remote service. Each public
' convenience method on ItemServiceClient wraps its input object in a per-operation request type.
' It then calls the hidden ItemService interface member, which hands the wrapper to the ClientBase
' channel, and finally unwraps the single member of the reply. The input classes are shaped for
' XmlSerializer: attributes fix element order and unqualified element naming, and every property
' setter raises PropertyChanged so bound views can follow edits. The caller builds and fills an
' input object first, then passes it to the matching client method.
Namespace ServiceItem
    
    ''' <summary>
    ''' Payload of the full-text search call, which ItemServiceClient.fullTextSearchMessages places
    ''' inside a fullTextSearchMessages wrapper. XmlSerializer writes email before searchCriteria
    ''' because of their Order values. An email left Nothing is omitted from the XML rather than
    ''' sent as an empty element, since the element is not marked nullable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class fullTextSearchMessagesInput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing store for email. Only the property setter writes it inside this class, so each
        ''' change made through the property also raises PropertyChanged.
        ''' </summary>
        Private emailField As String
        
        ''' <summary>
        ''' Backing store for searchCriteria, kept in the same way as emailField.
        ''' </summary>
        Private searchCriteriaField As searchCriteriaFullText
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                ' The value is stored before the event fires, so a handler that reads email back
                ' sees the new value. The event is raised even when the new value equals the old
                ' one, because no comparison is made.
                Me.emailField = value
                Me.RaisePropertyChanged("email")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property searchCriteria() As searchCriteriaFullText
            Get
                Return Me.searchCriteriaField
            End Get
            Set
                Me.searchCriteriaField = value
                Me.RaisePropertyChanged("searchCriteria")
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers receive the instance and the changed property's name as a string, which
        ''' matches the property names declared in this class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that subclasses can signal changes too. RaiseEvent does nothing when no
        ''' handler is attached, so setters work without subscribers. Handlers run synchronously on
        ''' the thread that called the setter. An exception thrown by a handler leaves the setter
        ''' after the field has already changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class moveMessagesInput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A plain Integer with no matching Specified member, so XmlSerializer always writes this
        ''' element. An instance whose destinationFolderId was never set sends 0.
        ''' </summary>
        Private destinationFolderIdField As Integer
        
        Private emailField As String
        
        ''' <summary>
        ''' Because the XmlElementAttribute sits on an array property, each item is written as its
        ''' own repeated messageIds element directly under the input, with no wrapping element.
        ''' IsNullable:=true makes a Nothing entry appear as an element marked xsi:nil instead of
        ''' being dropped, so the element count matches the array length. A Nothing array writes no
        ''' messageIds elements at all.
        ''' </summary>
        Private messageIdsField() As System.Nullable(Of Integer)
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property destinationFolderId() As Integer
            Get
                Return Me.destinationFolderIdField
            End Get
            Set
                ' As in every setter here, the field is assigned first and the notification
                ' follows.
                Me.destinationFolderIdField = value
                Me.RaisePropertyChanged("destinationFolderId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
                Me.RaisePropertyChanged("email")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("messageIds", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true, Order:=2)>  _
        Public Property messageIds() As System.Nullable(Of Integer)()
            Get
                Return Me.messageIdsField
            End Get
            Set
                ' The array reference is stored as given, not copied. Changing its items
                ' afterwards alters what is sent but raises no PropertyChanged.
                Me.messageIdsField = value
                Me.RaisePropertyChanged("messageIds")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class declares its own event, so a subscription on one instance reports only that
        ''' instance's setters.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same notification helper as in fullTextSearchMessagesInput, with the same synchronous,
        ''' no-subscriber-safe behaviour.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class updateMessagesInput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written first in the XML, per Order 0 on its property. A Nothing value is omitted.
        ''' </summary>
        Private emailField As String
        
        ''' <summary>
        ''' Same element layout as moveMessagesInput.messageIds, including xsi:nil for Nothing
        ''' entries. Its Order places it second, between email and operation.
        ''' </summary>
        Private messageIdsField() As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' A free string written as the third element. Nothing in this class restricts its value,
        ''' so any text, Nothing or an empty string is passed through as set.
        ''' </summary>
        Private operationField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
                Me.RaisePropertyChanged("email")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("messageIds", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true, Order:=1)>  _
        Public Property messageIds() As System.Nullable(Of Integer)()
            Get
                Return Me.messageIdsField
            End Get
            Set
                Me.messageIdsField = value
                Me.RaisePropertyChanged("messageIds")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property operation() As String
            Get
                Return Me.operationField
            End Get
            Set
                ' Validation, if any, would have to happen outside this setter, because it stores
                ' whatever it receives and then notifies.
                Me.operationField = value
                Me.RaisePropertyChanged("operation")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' ClientBase(Of ItemService) supplies the channel, the endpoint and the lifetime calls Open,
    ''' Close and Abort. For each operation, this class adds a hidden interface member that forwards
    ''' a wrapper request to the channel and a public member that builds that wrapper. After a
    ''' communication fault, the ClientBase state becomes Faulted and the instance can no longer
    ''' carry calls, so a new client is needed.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ItemServiceClient
        Inherits System.ServiceModel.ClientBase(Of Teleservices.ServiceItem.ItemService)
        Implements Teleservices.ServiceItem.ItemService
        
        ''' <summary>
        ''' Reads the endpoint for the ItemService contract from the application configuration.
        ''' Construction fails if the configuration holds no matching client endpoint, or more than
        ''' one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks the client endpoint with this name from configuration, so several endpoints for
        ''' the same contract can exist side by side.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and behaviours of the named configured endpoint but replaces its
        ''' address with remoteAddress, which must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload but accepts a prepared EndpointAddress, which can also carry
        ''' identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all, because binding and address are both supplied in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Explicit implementation of ItemService.syncMessages, hidden from IntelliSense by
        ''' EditorBrowsable Advanced. It passes the wrapper unchanged to the channel. Faults and
        ''' communication errors raised by the channel reach the caller as exceptions, since nothing
        ''' here catches them.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_syncMessages(ByVal request As Teleservices.ServiceItem.syncMessages) As Teleservices.ServiceItem.syncMessagesResponse Implements Teleservices.ServiceItem.ItemService.syncMessages
            Return MyBase.Channel.syncMessages(request)
        End Function
        
        ''' <summary>
        ''' Convenience form. The caller passes only the input, which goes into a fresh syncMessages
        ''' wrapper, and receives only the syncMessagesResponse1 member of the reply.
        ''' </summary>
        Public Function syncMessages(ByVal syncMessages1 As Teleservices.ServiceItem.syncMessagesInput) As Teleservices.ServiceItem.syncMessagesOutput
            Dim inValue As Teleservices.ServiceItem.syncMessages = New Teleservices.ServiceItem.syncMessages()
            inValue.syncMessages1 = syncMessages1
            ' The cast is needed because the interface member is exposed publicly under a
            ' different name. Going through ItemService reaches the forwarding member above.
            Dim retVal As Teleservices.ServiceItem.syncMessagesResponse = CType(Me,Teleservices.ServiceItem.ItemService).syncMessages(inValue)
            ' Assumes the channel returned a reply object. A Nothing reply would throw
            ' NullReferenceException on this member access.
            Return retVal.syncMessagesResponse1
        End Function
        
        ''' <summary>
        ''' Returns the channel's task as is, without awaiting it, so no code in this class runs
        ''' after the request starts.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_syncMessagesAsync(ByVal request As Teleservices.ServiceItem.syncMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.syncMessagesResponse) Implements Teleservices.ServiceItem.ItemService.syncMessagesAsync
            Return MyBase.Channel.syncMessagesAsync(request)
        End Function
        
        ''' <summary>
        ''' Unlike the synchronous form, the task yields the whole syncMessagesResponse wrapper. The
        ''' caller must read syncMessagesResponse1 from the awaited result.
        ''' </summary>
        Public Function syncMessagesAsync(ByVal syncMessages1 As Teleservices.ServiceItem.syncMessagesInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.syncMessagesResponse)
            Dim inValue As Teleservices.ServiceItem.syncMessages = New Teleservices.ServiceItem.syncMessages()
            inValue.syncMessages1 = syncMessages1
            Return CType(Me,Teleservices.ServiceItem.ItemService).syncMessagesAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Forwards the searchMessages wrapper to the channel, with the same exception behaviour as
        ''' the other hidden members.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_searchMessages(ByVal request As Teleservices.ServiceItem.searchMessages) As Teleservices.ServiceItem.searchMessagesResponse Implements Teleservices.ServiceItem.ItemService.searchMessages
            Return MyBase.Channel.searchMessages(request)
        End Function
        
        ''' <summary>
        ''' Returns the reply's message array exactly as deserialized, without substituting an empty
        ''' array. Callers should therefore check for Nothing before iterating.
        ''' </summary>
        Public Function searchMessages(ByVal searchMessages1 As Teleservices.ServiceItem.searchMessagesInput) As Teleservices.ServiceItem.message()
            Dim inValue As Teleservices.ServiceItem.searchMessages = New Teleservices.ServiceItem.searchMessages()
            inValue.searchMessages1 = searchMessages1
            Dim retVal As Teleservices.ServiceItem.searchMessagesResponse = CType(Me,Teleservices.ServiceItem.ItemService).searchMessages(inValue)
            Return retVal.searchMessagesResponse1
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_searchMessagesAsync(ByVal request As Teleservices.ServiceItem.searchMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.searchMessagesResponse) Implements Teleservices.ServiceItem.ItemService.searchMessagesAsync
            Return MyBase.Channel.searchMessagesAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the searchMessagesResponse wrapper rather than the array, matching the other
        ''' async members.
        ''' </summary>
        Public Function searchMessagesAsync(ByVal searchMessages1 As Teleservices.ServiceItem.searchMessagesInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.searchMessagesResponse)
            Dim inValue As Teleservices.ServiceItem.searchMessages = New Teleservices.ServiceItem.searchMessages()
            inValue.searchMessages1 = searchMessages1
            Return CType(Me,Teleservices.ServiceItem.ItemService).searchMessagesAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_sendMessage(ByVal request As Teleservices.ServiceItem.sendMessage) As Teleservices.ServiceItem.sendMessageResponse Implements Teleservices.ServiceItem.ItemService.sendMessage
            Return MyBase.Channel.sendMessage(request)
        End Function
        
        ''' <summary>
        ''' Same wrap, call and unwrap sequence as syncMessages, yielding the sendMessageOutput
        ''' carried in sendMessageResponse1.
        ''' </summary>
        Public Function sendMessage(ByVal sendMessage1 As Teleservices.ServiceItem.sendMessageInput) As Teleservices.ServiceItem.sendMessageOutput
            Dim inValue As Teleservices.ServiceItem.sendMessage = New Teleservices.ServiceItem.sendMessage()
            inValue.sendMessage1 = sendMessage1
            Dim retVal As Teleservices.ServiceItem.sendMessageResponse = CType(Me,Teleservices.ServiceItem.ItemService).sendMessage(inValue)
            Return retVal.sendMessageResponse1
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_sendMessageAsync(ByVal request As Teleservices.ServiceItem.sendMessage) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.sendMessageResponse) Implements Teleservices.ServiceItem.ItemService.sendMessageAsync
            Return MyBase.Channel.sendMessageAsync(request)
        End Function
        
        ''' <summary>
        ''' The awaited result is the sendMessageResponse wrapper, not the sendMessageOutput inside
        ''' it.
        ''' </summary>
        Public Function sendMessageAsync(ByVal sendMessage1 As Teleservices.ServiceItem.sendMessageInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.sendMessageResponse)
            Dim inValue As Teleservices.ServiceItem.sendMessage = New Teleservices.ServiceItem.sendMessage()
            inValue.sendMessage1 = sendMessage1
            Return CType(Me,Teleservices.ServiceItem.ItemService).sendMessageAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_fullTextSearchMessages(ByVal request As Teleservices.ServiceItem.fullTextSearchMessages) As Teleservices.ServiceItem.fullTextSearchMessagesResponse Implements Teleservices.ServiceItem.ItemService.fullTextSearchMessages
            Return MyBase.Channel.fullTextSearchMessages(request)
        End Function
        
        ''' <summary>
        ''' Takes the fullTextSearchMessagesInput defined above. As with searchMessages, the message
        ''' array is handed back without a Nothing check.
        ''' </summary>
        Public Function fullTextSearchMessages(ByVal fullTextSearchMessages1 As Teleservices.ServiceItem.fullTextSearchMessagesInput) As Teleservices.ServiceItem.message()
            Dim inValue As Teleservices.ServiceItem.fullTextSearchMessages = New Teleservices.ServiceItem.fullTextSearchMessages()
            inValue.fullTextSearchMessages1 = fullTextSearchMessages1
            Dim retVal As Teleservices.ServiceItem.fullTextSearchMessagesResponse = CType(Me,Teleservices.ServiceItem.ItemService).fullTextSearchMessages(inValue)
            Return retVal.fullTextSearchMessagesResponse1
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_fullTextSearchMessagesAsync(ByVal request As Teleservices.ServiceItem.fullTextSearchMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.fullTextSearchMessagesResponse) Implements Teleservices.ServiceItem.ItemService.fullTextSearchMessagesAsync
            Return MyBase.Channel.fullTextSearchMessagesAsync(request)
        End Function
        
        ''' <summary>
        ''' Wraps the input like the synchronous form but leaves unwrapping to the caller after
        ''' awaiting.
        ''' </summary>
        Public Function fullTextSearchMessagesAsync(ByVal fullTextSearchMessages1 As Teleservices.ServiceItem.fullTextSearchMessagesInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.fullTextSearchMessagesResponse)
            Dim inValue As Teleservices.ServiceItem.fullTextSearchMessages = New Teleservices.ServiceItem.fullTextSearchMessages()
            inValue.fullTextSearchMessages1 = fullTextSearchMessages1
            Return CType(Me,Teleservices.ServiceItem.ItemService).fullTextSearchMessagesAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_moveMessages(ByVal request As Teleservices.ServiceItem.moveMessages) As Teleservices.ServiceItem.moveMessagesResponse Implements Teleservices.ServiceItem.ItemService.moveMessages
            Return MyBase.Channel.moveMessages(request)
        End Function
        
        ''' <summary>
        ''' A Sub, so the moveMessagesResponse returned by the interface call is discarded.
        ''' Returning normally means only that the call raised no exception.
        ''' </summary>
        Public Sub moveMessages(ByVal moveMessages1 As Teleservices.ServiceItem.moveMessagesInput)
            Dim inValue As Teleservices.ServiceItem.moveMessages = New Teleservices.ServiceItem.moveMessages()
            inValue.moveMessages1 = moveMessages1
            CType(Me,Teleservices.ServiceItem.ItemService).moveMessages(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_moveMessagesAsync(ByVal request As Teleservices.ServiceItem.moveMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.moveMessagesResponse) Implements Teleservices.ServiceItem.ItemService.moveMessagesAsync
            Return MyBase.Channel.moveMessagesAsync(request)
        End Function
        
        ''' <summary>
        ''' Unlike the Sub above, this form exposes the moveMessagesResponse wrapper through its
        ''' task.
        ''' </summary>
        Public Function moveMessagesAsync(ByVal moveMessages1 As Teleservices.ServiceItem.moveMessagesInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.moveMessagesResponse)
            Dim inValue As Teleservices.ServiceItem.moveMessages = New Teleservices.ServiceItem.moveMessages()
            inValue.moveMessages1 = moveMessages1
            Return CType(Me,Teleservices.ServiceItem.ItemService).moveMessagesAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_updateMessages(ByVal request As Teleservices.ServiceItem.updateMessages) As Teleservices.ServiceItem.updateMessagesResponse Implements Teleservices.ServiceItem.ItemService.updateMessages
            Return MyBase.Channel.updateMessages(request)
        End Function
        
        ''' <summary>
        ''' Sends an updateMessagesInput and discards the reply, like moveMessages. An error
        ''' surfaces only as a thrown exception.
        ''' </summary>
        Public Sub updateMessages(ByVal updateMessages1 As Teleservices.ServiceItem.updateMessagesInput)
            Dim inValue As Teleservices.ServiceItem.updateMessages = New Teleservices.ServiceItem.updateMessages()
            inValue.updateMessages1 = updateMessages1
            CType(Me,Teleservices.ServiceItem.ItemService).updateMessages(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_updateMessagesAsync(ByVal request As Teleservices.ServiceItem.updateMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.updateMessagesResponse) Implements Teleservices.ServiceItem.ItemService.updateMessagesAsync
            Return MyBase.Channel.updateMessagesAsync(request)
        End Function
        
        ''' <summary>
        ''' The task carries the updateMessagesResponse wrapper, which the synchronous form throws
        ''' away.
        ''' </summary>
        Public Function updateMessagesAsync(ByVal updateMessages1 As Teleservices.ServiceItem.updateMessagesInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.updateMessagesResponse)
            Dim inValue As Teleservices.ServiceItem.updateMessages = New Teleservices.ServiceItem.updateMessages()
            inValue.updateMessages1 = updateMessages1
            Return CType(Me,Teleservices.ServiceItem.ItemService).updateMessagesAsync(inValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_draftMessage(ByVal request As Teleservices.ServiceItem.draftMessage) As Teleservices.ServiceItem.draftMessageResponse Implements Teleservices.ServiceItem.ItemService.draftMessage
            Return MyBase.Channel.draftMessage(request)
        End Function
        
        ''' <summary>
        ''' Same pattern as sendMessage, yielding the draftMessageOutput carried in
        ''' draftMessageResponse1.
        ''' </summary>
        Public Function draftMessage(ByVal draftMessage1 As Teleservices.ServiceItem.draftMessageInput) As Teleservices.ServiceItem.draftMessageOutput
            Dim inValue As Teleservices.ServiceItem.draftMessage = New Teleservices.ServiceItem.draftMessage()
            inValue.draftMessage1 = draftMessage1
            Dim retVal As Teleservices.ServiceItem.draftMessageResponse = CType(Me,Teleservices.ServiceItem.ItemService).draftMessage(inValue)
            Return retVal.draftMessageResponse1
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceItem_ItemService_draftMessageAsync(ByVal request As Teleservices.ServiceItem.draftMessage) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.draftMessageResponse) Implements Teleservices.ServiceItem.ItemService.draftMessageAsync
            Return MyBase.Channel.draftMessageAsync(request)
        End Function
        
        ''' <summary>
        ''' Callers must read draftMessageResponse1 from the awaited wrapper themselves.
        ''' </summary>
        Public Function draftMessageAsync(ByVal draftMessage1 As Teleservices.ServiceItem.draftMessageInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.draftMessageResponse)
            Dim inValue As Teleservices.ServiceItem.draftMessage = New Teleservices.ServiceItem.draftMessage()
            inValue.draftMessage1 = draftMessage1
            Return CType(Me,Teleservices.ServiceItem.ItemService).draftMessageAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Here the interface member keeps the operation's own name. The public parameterless noOp
        ''' below overloads it by signature rather than using a prefixed name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function noOp(ByVal request As Teleservices.ServiceItem.noOp) As Teleservices.ServiceItem.noOpResponse Implements Teleservices.ServiceItem.ItemService.noOp
            Return MyBase.Channel.noOp(request)
        End Function
        
        ''' <summary>
        ''' No input exists for this operation, so an empty noOp request is built and the reply is
        ''' discarded. The Sub returns only after the channel call has completed without an
        ''' exception.
        ''' </summary>
        Public Sub noOp()
            Dim inValue As Teleservices.ServiceItem.noOp = New Teleservices.ServiceItem.noOp()
            CType(Me,Teleservices.ServiceItem.ItemService).noOp(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function noOpAsync(ByVal request As Teleservices.ServiceItem.noOp) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.noOpResponse) Implements Teleservices.ServiceItem.ItemService.noOpAsync
            Return MyBase.Channel.noOpAsync(request)
        End Function
        
        ''' <summary>
        ''' Builds the same empty request and returns the channel's task, whose result is the
        ''' noOpResponse wrapper.
        ''' </summary>
        Public Function noOpAsync() As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.noOpResponse)
            Dim inValue As Teleservices.ServiceItem.noOp = New Teleservices.ServiceItem.noOp()
            Return CType(Me,Teleservices.ServiceItem.ItemService).noOpAsync(inValue)
        End Function
    End Class
End Namespace
