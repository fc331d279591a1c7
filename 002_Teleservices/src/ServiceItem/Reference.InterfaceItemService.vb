' Le contrat ItemService (messages de la messagerie MSSanté) et les messages de ses opérations, tels
' que les génère la référence de service ; les types de données que Reference.vb n'a pas, sans les
' champs qu'aucun code n'emploie.
Namespace ServiceItem

    ''' <summary>
    ''' Contract for eight message operations. Each has a blocking form carrying XmlSerializerFormat
    ''' with SupportFaults, plus a Task form paired with it by the Async suffix. Every operation
    ''' declares an empty Action, so requests carry an empty SOAP action and the service has to tell
    ''' operations apart by the body element. ConfigurationName is the value an endpoint's contract
    ''' attribute must carry to be matched to this interface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://services.msg.mss.asip.fr/", ConfigurationName:="ServiceItem.ItemService")>  _
    Public Interface ItemService

        ''' <summary>
        ''' Synchronisation call. The request body is the syncMessages element holding a
        ''' syncMessagesInput, and the reply is read into a syncMessagesOutput.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function syncMessages(ByVal request As Teleservices.ServiceItem.syncMessages) As Teleservices.ServiceItem.syncMessagesResponse

        ''' <summary>
        ''' Task form of syncMessages. Faults and transport errors surface when the Task is awaited,
        ''' not when this method returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function syncMessagesAsync(ByVal request As Teleservices.ServiceItem.syncMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.syncMessagesResponse)

        ''' <summary>
        ''' Search call whose reply is an array of message items rather than a single output object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function searchMessages(ByVal request As Teleservices.ServiceItem.searchMessages) As Teleservices.ServiceItem.searchMessagesResponse

        ''' <summary>
        ''' Task form of searchMessages; the awaited result wraps the same array.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function searchMessagesAsync(ByVal request As Teleservices.ServiceItem.searchMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.searchMessagesResponse)

        ''' <summary>
        ''' Send call. The sendMessageInput goes out as the sendMessage body element, and the reply
        ''' maps to a sendMessageOutput.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function sendMessage(ByVal request As Teleservices.ServiceItem.sendMessage) As Teleservices.ServiceItem.sendMessageResponse

        ''' <summary>
        ''' Task form of sendMessage, with the same request and reply mapping.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function sendMessageAsync(ByVal request As Teleservices.ServiceItem.sendMessage) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.sendMessageResponse)

        ''' <summary>
        ''' Full-text search. It returns a message array like searchMessages but takes its own input
        ''' type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function fullTextSearchMessages(ByVal request As Teleservices.ServiceItem.fullTextSearchMessages) As Teleservices.ServiceItem.fullTextSearchMessagesResponse

        ''' <summary>
        ''' Task form of fullTextSearchMessages.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function fullTextSearchMessagesAsync(ByVal request As Teleservices.ServiceItem.fullTextSearchMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.fullTextSearchMessagesResponse)

        ''' <summary>
        ''' Move call. The reply class below declares only a constructor, so a normal return carries
        ''' no data, and success shows only as the absence of a fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function moveMessages(ByVal request As Teleservices.ServiceItem.moveMessages) As Teleservices.ServiceItem.moveMessagesResponse

        ''' <summary>
        ''' Task form of moveMessages; only a fault on await signals failure.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function moveMessagesAsync(ByVal request As Teleservices.ServiceItem.moveMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.moveMessagesResponse)

        ''' <summary>
        ''' Update call. As with moveMessages, the reply holds no data, so only a fault signals
        ''' failure.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function updateMessages(ByVal request As Teleservices.ServiceItem.updateMessages) As Teleservices.ServiceItem.updateMessagesResponse

        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function updateMessagesAsync(ByVal request As Teleservices.ServiceItem.updateMessages) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.updateMessagesResponse)

        ''' <summary>
        ''' Draft call. The draftMessageInput is sent as the draftMessage body element, and the
        ''' reply is read into a draftMessageOutput.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function draftMessage(ByVal request As Teleservices.ServiceItem.draftMessage) As Teleservices.ServiceItem.draftMessageResponse

        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function draftMessageAsync(ByVal request As Teleservices.ServiceItem.draftMessage) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.draftMessageResponse)

        ''' <summary>
        ''' Both request and reply are wrapped with no body members, so the call sends an empty noOp
        ''' element and expects an empty noOpResponse element.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function noOp(ByVal request As Teleservices.ServiceItem.noOp) As Teleservices.ServiceItem.noOpResponse

        ''' <summary>
        ''' Task form of noOp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function noOpAsync(ByVal request As Teleservices.ServiceItem.noOp) As System.Threading.Tasks.Task(Of Teleservices.ServiceItem.noOpResponse)
    End Interface

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class syncMessages

        ''' <summary>
        ''' Name fixes the body element as syncMessages in the service namespace, independently of
        ''' the field name. Renaming the field leaves the XML unchanged, while changing Name changes
        ''' what the service receives. The message is unwrapped, so this element is the whole body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="syncMessages", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public syncMessages1 As Teleservices.ServiceItem.syncMessagesInput

        ''' <summary>
        ''' Leaves syncMessages1 as Nothing, to be assigned afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Stores the input reference as given, without copying it.
        ''' </summary>
        Public Sub New(ByVal syncMessages1 As Teleservices.ServiceItem.syncMessagesInput)
            MyBase.New
            Me.syncMessages1 = syncMessages1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class syncMessagesResponse

        ''' <summary>
        ''' The reply body element must be named syncMessagesResponse in the service namespace for
        ''' its content to be read into this field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="syncMessagesResponse", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public syncMessagesResponse1 As Teleservices.ServiceItem.syncMessagesOutput

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Stores the output as given; mainly useful for building replies in tests.
        ''' </summary>
        Public Sub New(ByVal syncMessagesResponse1 As Teleservices.ServiceItem.syncMessagesOutput)
            MyBase.New
            Me.syncMessagesResponse1 = syncMessagesResponse1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class searchMessages

        ''' <summary>
        ''' Same naming rule as the other request bodies: the element on the wire is searchMessages,
        ''' and the field name plays no part.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="searchMessages", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public searchMessages1 As Teleservices.ServiceItem.searchMessagesInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal searchMessages1 As Teleservices.ServiceItem.searchMessagesInput)
            MyBase.New
            Me.searchMessages1 = searchMessages1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class searchMessagesResponse

        ''' <summary>
        ''' XmlElement names each array item "return", so the message items are read from return
        ''' elements. The array's length follows the number of items received.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="searchMessagesResponse", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute("return")>  _
        Public searchMessagesResponse1 As Teleservices.ServiceItem.message()

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Keeps the caller's array itself rather than a copy, so later changes to that array show
        ''' through this field.
        ''' </summary>
        Public Sub New(ByVal searchMessagesResponse1 As Teleservices.ServiceItem.message())
            MyBase.New
            Me.searchMessagesResponse1 = searchMessagesResponse1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class sendMessage

        ''' <summary>
        ''' Body element sendMessage in the service namespace, carrying the sendMessageInput.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="sendMessage", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public sendMessage1 As Teleservices.ServiceItem.sendMessageInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal sendMessage1 As Teleservices.ServiceItem.sendMessageInput)
            MyBase.New
            Me.sendMessage1 = sendMessage1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class sendMessageResponse

        ''' <summary>
        ''' The reply element must be sendMessageResponse in the service namespace to fill this
        ''' field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="sendMessageResponse", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public sendMessageResponse1 As Teleservices.ServiceItem.sendMessageOutput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal sendMessageResponse1 As Teleservices.ServiceItem.sendMessageOutput)
            MyBase.New
            Me.sendMessageResponse1 = sendMessageResponse1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class fullTextSearchMessages

        ''' <summary>
        ''' Body element fullTextSearchMessages, carrying the full-text input.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="fullTextSearchMessages", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public fullTextSearchMessages1 As Teleservices.ServiceItem.fullTextSearchMessagesInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal fullTextSearchMessages1 As Teleservices.ServiceItem.fullTextSearchMessagesInput)
            MyBase.New
            Me.fullTextSearchMessages1 = fullTextSearchMessages1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class fullTextSearchMessagesResponse

        ''' <summary>
        ''' Same return-element rule as the searchMessages reply: each message item is read from a
        ''' return element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="fullTextSearchMessagesResponse", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute("return")>  _
        Public fullTextSearchMessagesResponse1 As Teleservices.ServiceItem.message()

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Keeps the caller's array itself, not a copy.
        ''' </summary>
        Public Sub New(ByVal fullTextSearchMessagesResponse1 As Teleservices.ServiceItem.message())
            MyBase.New
            Me.fullTextSearchMessagesResponse1 = fullTextSearchMessagesResponse1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class moveMessages

        ''' <summary>
        ''' Body element moveMessages, carrying the moveMessagesInput.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="moveMessages", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public moveMessages1 As Teleservices.ServiceItem.moveMessagesInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal moveMessages1 As Teleservices.ServiceItem.moveMessagesInput)
            MyBase.New
            Me.moveMessages1 = moveMessages1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="moveMessagesResponse", WrapperNamespace:="http://services.msg.mss.asip.fr/", IsWrapped:=true)>  _
    Partial Public Class moveMessagesResponse

        ''' <summary>
        ''' Wrapped reply: the body must be a moveMessagesResponse element in the service namespace.
        ''' With only this constructor declared, nothing inside that element is kept.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class updateMessages

        ''' <summary>
        ''' Body element updateMessages, carrying the updateMessagesInput.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="updateMessages", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public updateMessages1 As Teleservices.ServiceItem.updateMessagesInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal updateMessages1 As Teleservices.ServiceItem.updateMessagesInput)
            MyBase.New
            Me.updateMessages1 = updateMessages1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="updateMessagesResponse", WrapperNamespace:="http://services.msg.mss.asip.fr/", IsWrapped:=true)>  _
    Partial Public Class updateMessagesResponse

        ''' <summary>
        ''' Same shape as moveMessagesResponse: an updateMessagesResponse wrapper whose content is
        ''' discarded, so a return without a fault is the whole result.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class draftMessage

        ''' <summary>
        ''' Body element draftMessage, carrying the draftMessageInput.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="draftMessage", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public draftMessage1 As Teleservices.ServiceItem.draftMessageInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal draftMessage1 As Teleservices.ServiceItem.draftMessageInput)
            MyBase.New
            Me.draftMessage1 = draftMessage1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class draftMessageResponse

        ''' <summary>
        ''' The reply element must be draftMessageResponse in the service namespace to fill this
        ''' field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="draftMessageResponse", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public draftMessageResponse1 As Teleservices.ServiceItem.draftMessageOutput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal draftMessageResponse1 As Teleservices.ServiceItem.draftMessageOutput)
            MyBase.New
            Me.draftMessageResponse1 = draftMessageResponse1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="noOp", WrapperNamespace:="http://services.msg.mss.asip.fr/", IsWrapped:=true)>  _
    Partial Public Class noOp

        ''' <summary>
        ''' Wrapped request with no body members, so the body sent is just an empty noOp element in
        ''' the service namespace.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="noOpResponse", WrapperNamespace:="http://services.msg.mss.asip.fr/", IsWrapped:=true)>  _
    Partial Public Class noOpResponse

        ''' <summary>
        ''' Reply counterpart: an empty noOpResponse wrapper element, where a return without a fault
        ''' is the whole result.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class syncMessagesInput
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class syncMessagesOutput
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class searchMessagesInput
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class sendMessageInput
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class sendMessageOutput
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class draftMessageInput
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class draftMessageOutput
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class message
        Inherits Object
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://services.msg.mss.asip.fr/")>  _
    Partial Public Class searchCriteriaFullText
        Inherits Object
    End Class
End Namespace
