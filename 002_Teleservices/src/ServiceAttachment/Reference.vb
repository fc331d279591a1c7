' Defines the XML message classes and a WCF client for a remote service that uploads, downloads
' and removes attachments. A caller fills an input object and passes it to the matching
' AttachmentServiceClient method. That method wraps the input in a request message, sends it
' through the client base channel and, for synchronous upload and download, returns the output
' object taken from the response. Each data class keeps its values in private fields and raises
' PropertyChanged from every setter, so bound views follow changes. The XmlElement Order values
' fix the element sequence the serializer writes and expects, so any new property needs its own
' order value.
Namespace ServiceAttachment

    ''' <summary>
    ''' Names one attachment to delete by an email address, a message number and a part number, with
    ''' the same three elements in the same order as downloadAttachmentInput.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class removeAttachmentInput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private emailField As String

        ''' <summary>
        ''' An Integer cannot be Nothing, so an unset messageId still goes out as 0 instead of being
        ''' left out of the message.
        ''' </summary>
        Private messageIdField As Integer

        Private partField As Integer

        ''' <summary>
        ''' Unqualified form writes the element name without the type's namespace, and Order 0 makes
        ''' it the first child element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
                ' Raised on every assignment, even when the new value equals the old one, and also
                ' while the serializer fills the object from incoming XML.
                Me.RaisePropertyChanged("email")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property messageId() As Integer
            Get
                Return Me.messageIdField
            End Get
            Set
                Me.messageIdField = value
                Me.RaisePropertyChanged("messageId")
            End Set
        End Property

        ''' <summary>
        ''' Part number within the message, sent as 0 when never set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property part() As Integer
            Get
                Return Me.partField
            End Get
            Set
                Me.partField = value
                Me.RaisePropertyChanged("part")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so a subclass can raise the event for properties of its own.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden field Visual Basic creates for the event. Copying
            ' it into a local first means a handler removed on another thread between the test and
            ' the call cannot leave a null delegate to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds a single code string with the same change-notification pattern as the other message
    ''' classes. No client method in this namespace takes it as input or returns it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class ErreurTechnique
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private codeField As String

        ''' <summary>
        ''' IsNullable true makes a Nothing code serialize as an empty element marked xsi:nil
        ''' instead of being omitted. When such an element is read back, code becomes Nothing again.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true, Order:=0)>  _
        Public Property code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
                Me.RaisePropertyChanged("code")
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
    ''' Upload request: the file bytes together with their content type, the file name and an email
    ''' address. Elements are written in the order contentType, email, file, fileName.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class uploadAttachmentInput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private contentTypeField As String

        Private emailField As String

        ''' <summary>
        ''' The setter stores the caller's array reference without copying it, so changes the caller
        ''' makes to that array after assignment appear when the object is serialized.
        ''' </summary>
        Private fileField() As Byte

        Private fileNameField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property contentType() As String
            Get
                Return Me.contentTypeField
            End Get
            Set
                Me.contentTypeField = value
                Me.RaisePropertyChanged("contentType")
            End Set
        End Property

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

        ''' <summary>
        ''' The base64Binary data type sends the bytes as base64 text, which takes four characters
        ''' for every three bytes. For example, a 300 byte file becomes 400 characters in the
        ''' message.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=2)>  _
        Public Property file() As Byte()
            Get
                Return Me.fileField
            End Get
            Set
                ' Assigning the same array again still raises PropertyChanged, but changing bytes
                ' inside the array does not.
                Me.fileField = value
                Me.RaisePropertyChanged("file")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property fileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
                Me.RaisePropertyChanged("fileName")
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
    ''' Holds the attachment identifier string that AttachmentServiceClient.uploadAttachment takes
    ''' out of the upload response and returns to its caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class uploadAttachmentOutput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private attachmentIdField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property attachmentId() As String
            Get
                Return Me.attachmentIdField
            End Get
            Set
                Me.attachmentIdField = value
                Me.RaisePropertyChanged("attachmentId")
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
    ''' Download request naming an attachment by email, message number and part number. Both
    ''' integers default to 0 when not assigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class downloadAttachmentInput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private emailField As String

        Private messageIdField As Integer

        Private partField As Integer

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

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property messageId() As Integer
            Get
                Return Me.messageIdField
            End Get
            Set
                Me.messageIdField = value
                Me.RaisePropertyChanged("messageId")
            End Set
        End Property

        ''' <summary>
        ''' Part number within the message; like messageId it is always serialized because it is a
        ''' value type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property part() As Integer
            Get
                Return Me.partField
            End Get
            Set
                Me.partField = value
                Me.RaisePropertyChanged("part")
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
    ''' Carries only the downloaded file bytes, decoded from base64. No file name or content type
    ''' comes back, so a caller that needs them must keep them from its own records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Public Class downloadAttachmentOutput
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fileField() As Byte

        ''' <summary>
        ''' Order 0 and base64Binary match the file element of uploadAttachmentInput, so the same
        ''' bytes travel in the same encoding in both directions.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=0)>  _
        Public Property file() As Byte()
            Get
                Return Me.fileField
            End Get
            Set
                Me.fileField = value
                Me.RaisePropertyChanged("file")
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
    ''' Each contract operation appears as a pair of members. One is an explicit interface
    ''' implementation, hidden from IntelliSense, that passes a ready request message to the
    ''' channel. The other is a public wrapper that builds that message from an input object.
    ''' ClientBase owns the channel, and closing or disposing the client releases it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class AttachmentServiceClient
        Inherits System.ServiceModel.ClientBase(Of Teleservices.ServiceAttachment.AttachmentService)
        Implements Teleservices.ServiceAttachment.AttachmentService

        ''' <summary>
        ''' Takes binding and address from the one client endpoint configured for the
        ''' AttachmentService contract; construction fails when there are none or several.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Selects a configured endpoint by its name attribute, which helps when several endpoints
        ''' exist for the same contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Keeps the binding from the named endpoint but replaces its address with the given URI
        ''' string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Needs no configuration at all: the binding and address given here fully define the
        ''' endpoint.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Contract implementation under a different public name, so it does not clash with the
        ''' convenience overload removeAttachment below. It forwards the request unchanged to the
        ''' channel proxy.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceAttachment_AttachmentService_removeAttachment(ByVal request As Teleservices.ServiceAttachment.removeAttachment) As Teleservices.ServiceAttachment.removeAttachmentResponse Implements Teleservices.ServiceAttachment.AttachmentService.removeAttachment
            Return MyBase.Channel.removeAttachment(request)
        End Function

        Public Sub removeAttachment(ByVal removeAttachment1 As Teleservices.ServiceAttachment.removeAttachmentInput)
            ' Wraps the caller's input as the single member of the request message the contract
            ' expects.
            Dim inValue As Teleservices.ServiceAttachment.removeAttachment = New Teleservices.ServiceAttachment.removeAttachment()
            inValue.removeAttachment1 = removeAttachment1
            ' The cast is needed because the implementing method is public under another name, so
            ' the contract name only resolves through the interface. The response is not passed
            ' back, and the call returns once the service has replied or the channel raises an
            ' exception.
            Dim retVal As Teleservices.ServiceAttachment.removeAttachmentResponse = CType(Me,Teleservices.ServiceAttachment.AttachmentService).removeAttachment(inValue)
        End Sub

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceAttachment_AttachmentService_removeAttachmentAsync(ByVal request As Teleservices.ServiceAttachment.removeAttachment) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.removeAttachmentResponse) Implements Teleservices.ServiceAttachment.AttachmentService.removeAttachmentAsync
            ' Returns the channel's task directly, so failures surface when the task is awaited
            ' rather than here.
            Return MyBase.Channel.removeAttachmentAsync(request)
        End Function

        ''' <summary>
        ''' Unlike the synchronous version, this returns the full response message inside a task,
        ''' and any error appears when that task is awaited.
        ''' </summary>
        Public Function removeAttachmentAsync(ByVal removeAttachment1 As Teleservices.ServiceAttachment.removeAttachmentInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.removeAttachmentResponse)
            Dim inValue As Teleservices.ServiceAttachment.removeAttachment = New Teleservices.ServiceAttachment.removeAttachment()
            inValue.removeAttachment1 = removeAttachment1
            Return CType(Me,Teleservices.ServiceAttachment.AttachmentService).removeAttachmentAsync(inValue)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceAttachment_AttachmentService_uploadAttachment(ByVal request As Teleservices.ServiceAttachment.uploadAttachment) As Teleservices.ServiceAttachment.uploadAttachmentResponse Implements Teleservices.ServiceAttachment.AttachmentService.uploadAttachment
            ' Sends the already wrapped request and returns the whole response message. The public
            ' uploadAttachment overload is the one that unwraps it.
            Return MyBase.Channel.uploadAttachment(request)
        End Function

        ''' <summary>
        ''' Synchronous upload that returns the inner output object, so callers read attachmentId
        ''' directly from the result.
        ''' </summary>
        Public Function uploadAttachment(ByVal uploadAttachment1 As Teleservices.ServiceAttachment.uploadAttachmentInput) As Teleservices.ServiceAttachment.uploadAttachmentOutput
            Dim inValue As Teleservices.ServiceAttachment.uploadAttachment = New Teleservices.ServiceAttachment.uploadAttachment()
            inValue.uploadAttachment1 = uploadAttachment1
            ' Blocks until the service replies; a fault or transport error is raised here as an
            ' exception.
            Dim retVal As Teleservices.ServiceAttachment.uploadAttachmentResponse = CType(Me,Teleservices.ServiceAttachment.AttachmentService).uploadAttachment(inValue)
            ' Only the inner output is kept and the surrounding response message is dropped. If
            ' the reply carried no output element, this returns Nothing.
            Return retVal.uploadAttachmentResponse1
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceAttachment_AttachmentService_uploadAttachmentAsync(ByVal request As Teleservices.ServiceAttachment.uploadAttachment) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.uploadAttachmentResponse) Implements Teleservices.ServiceAttachment.AttachmentService.uploadAttachmentAsync
            Return MyBase.Channel.uploadAttachmentAsync(request)
        End Function

        ''' <summary>
        ''' Returns the response message, not the output, so after awaiting, callers read
        ''' uploadAttachmentResponse1 to reach attachmentId.
        ''' </summary>
        Public Function uploadAttachmentAsync(ByVal uploadAttachment1 As Teleservices.ServiceAttachment.uploadAttachmentInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.uploadAttachmentResponse)
            Dim inValue As Teleservices.ServiceAttachment.uploadAttachment = New Teleservices.ServiceAttachment.uploadAttachment()
            inValue.uploadAttachment1 = uploadAttachment1
            Return CType(Me,Teleservices.ServiceAttachment.AttachmentService).uploadAttachmentAsync(inValue)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceAttachment_AttachmentService_downloadAttachment(ByVal request As Teleservices.ServiceAttachment.downloadAttachment) As Teleservices.ServiceAttachment.downloadAttachmentResponse Implements Teleservices.ServiceAttachment.AttachmentService.downloadAttachment
            ' Forwards the wrapped download request to the channel, which serializes it and waits
            ' for the reply message.
            Return MyBase.Channel.downloadAttachment(request)
        End Function

        ''' <summary>
        ''' Synchronous download that returns the output object holding the file bytes, decoded from
        ''' base64 by the serializer.
        ''' </summary>
        Public Function downloadAttachment(ByVal downloadAttachment1 As Teleservices.ServiceAttachment.downloadAttachmentInput) As Teleservices.ServiceAttachment.downloadAttachmentOutput
            Dim inValue As Teleservices.ServiceAttachment.downloadAttachment = New Teleservices.ServiceAttachment.downloadAttachment()
            inValue.downloadAttachment1 = downloadAttachment1
            ' Called through the interface for the same reason as in removeAttachment. The whole
            ' file arrives in memory as one byte array.
            Dim retVal As Teleservices.ServiceAttachment.downloadAttachmentResponse = CType(Me,Teleservices.ServiceAttachment.AttachmentService).downloadAttachment(inValue)
            ' Unwraps the output from the response. A caller must check for Nothing before reading
            ' file if the reply had no output element.
            Return retVal.downloadAttachmentResponse1
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ServiceAttachment_AttachmentService_downloadAttachmentAsync(ByVal request As Teleservices.ServiceAttachment.downloadAttachment) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.downloadAttachmentResponse) Implements Teleservices.ServiceAttachment.AttachmentService.downloadAttachmentAsync
            ' Task-based form of the download call; it passes the request message straight to the
            ' channel.
            Return MyBase.Channel.downloadAttachmentAsync(request)
        End Function

        ''' <summary>
        ''' As with uploadAttachmentAsync, the awaited result is the response message, and
        ''' downloadAttachmentResponse1 holds the output with the file bytes.
        ''' </summary>
        Public Function downloadAttachmentAsync(ByVal downloadAttachment1 As Teleservices.ServiceAttachment.downloadAttachmentInput) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.downloadAttachmentResponse)
            Dim inValue As Teleservices.ServiceAttachment.downloadAttachment = New Teleservices.ServiceAttachment.downloadAttachment()
            inValue.downloadAttachment1 = downloadAttachment1
            Return CType(Me,Teleservices.ServiceAttachment.AttachmentService).downloadAttachmentAsync(inValue)
        End Function
    End Class

End Namespace
