' Le contrat AttachmentService (pièces jointes de la messagerie MSSanté) et les messages de ses
' opérations, tels que les génère la référence de service, avec les types de données de Reference.vb.
Namespace ServiceAttachment

    ''' <summary>
    ''' Each attachment operation is declared twice, blocking and Task-returning, and WCF pairs such
    ''' methods by name into one operation, so the fault contract and XmlSerializer format given on
    ''' the blocking declaration also govern the async one. Action "" sends an empty SOAP action,
    ''' and ReplyAction "*" accepts a reply whatever its action.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://services.msg.mss.asip.fr/", ConfigurationName:="ServiceAttachment.AttachmentService")>  _
    Public Interface AttachmentService

        ''' <summary>
        ''' A fault whose detail reads as ErreurTechnique reaches the caller as FaultException(Of
        ''' ErreurTechnique). SupportFaults:=True lets the XmlSerializer, rather than the data
        ''' contract serializer, read that detail; a fault carrying any other detail arrives as a
        ''' plain FaultException.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.FaultContractAttribute(GetType(Teleservices.ServiceAttachment.ErreurTechnique), Action:="", Name:="ErreurTechnique"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function removeAttachment(ByVal request As Teleservices.ServiceAttachment.removeAttachment) As Teleservices.ServiceAttachment.removeAttachmentResponse

        ''' <summary>
        ''' Same exchange as removeAttachment; the returned task completes with the response, or
        ''' fails with the exception the blocking call would have thrown.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function removeAttachmentAsync(ByVal request As Teleservices.ServiceAttachment.removeAttachment) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.removeAttachmentResponse)

        ''' <summary>
        ''' Sends the uploadAttachmentInput held by the request and returns the
        ''' uploadAttachmentOutput carried by the reply, with the same ErreurTechnique fault
        ''' handling as removeAttachment.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.FaultContractAttribute(GetType(Teleservices.ServiceAttachment.ErreurTechnique), Action:="", Name:="ErreurTechnique"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function uploadAttachment(ByVal request As Teleservices.ServiceAttachment.uploadAttachment) As Teleservices.ServiceAttachment.uploadAttachmentResponse

        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function uploadAttachmentAsync(ByVal request As Teleservices.ServiceAttachment.uploadAttachment) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.uploadAttachmentResponse)

        ''' <summary>
        ''' Same pattern again: the downloadAttachmentInput goes out, and the
        ''' downloadAttachmentOutput comes back inside downloadAttachmentResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.FaultContractAttribute(GetType(Teleservices.ServiceAttachment.ErreurTechnique), Action:="", Name:="ErreurTechnique"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function downloadAttachment(ByVal request As Teleservices.ServiceAttachment.downloadAttachment) As Teleservices.ServiceAttachment.downloadAttachmentResponse

        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function downloadAttachmentAsync(ByVal request As Teleservices.ServiceAttachment.downloadAttachment) As System.Threading.Tasks.Task(Of Teleservices.ServiceAttachment.downloadAttachmentResponse)
    End Interface

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class removeAttachment

        ''' <summary>
        ''' With IsWrapped:=False the SOAP body holds only this one element. The field takes a 1
        ''' suffix because the class already uses the bare name, and Name puts "removeAttachment"
        ''' back on the element sent on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="removeAttachment", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public removeAttachment1 As Teleservices.ServiceAttachment.removeAttachmentInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal removeAttachment1 As Teleservices.ServiceAttachment.removeAttachmentInput)
            MyBase.New
            Me.removeAttachment1 = removeAttachment1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="removeAttachmentResponse", WrapperNamespace:="http://services.msg.mss.asip.fr/", IsWrapped:=true)>  _
    Partial Public Class removeAttachmentResponse

        ''' <summary>
        ''' This reply is wrapped but has no members, so its body is an empty
        ''' removeAttachmentResponse element and a call that returns without a fault yields no
        ''' further result.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class uploadAttachment

        ''' <summary>
        ''' Unwrapped like the other requests, so the body is the single uploadAttachment element,
        ''' mapped onto the suffixed field through Name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="uploadAttachment", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public uploadAttachment1 As Teleservices.ServiceAttachment.uploadAttachmentInput

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Lets a request be built and passed to uploadAttachment in a single expression.
        ''' </summary>
        Public Sub New(ByVal uploadAttachment1 As Teleservices.ServiceAttachment.uploadAttachmentInput)
            MyBase.New
            Me.uploadAttachment1 = uploadAttachment1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class uploadAttachmentResponse

        ''' <summary>
        ''' Unlike removeAttachmentResponse, this reply is unwrapped, so the body element itself is
        ''' the uploadAttachmentOutput, read under the name uploadAttachmentResponse.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="uploadAttachmentResponse", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public uploadAttachmentResponse1 As Teleservices.ServiceAttachment.uploadAttachmentOutput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal uploadAttachmentResponse1 As Teleservices.ServiceAttachment.uploadAttachmentOutput)
            MyBase.New
            Me.uploadAttachmentResponse1 = uploadAttachmentResponse1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class downloadAttachment

        ''' <summary>
        ''' The body element downloadAttachment carries the download request, mapped onto the
        ''' suffixed field in the same way as the other requests.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="downloadAttachment", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public downloadAttachment1 As Teleservices.ServiceAttachment.downloadAttachmentInput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal downloadAttachment1 As Teleservices.ServiceAttachment.downloadAttachmentInput)
            MyBase.New
            Me.downloadAttachment1 = downloadAttachment1
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Public Class downloadAttachmentResponse

        ''' <summary>
        ''' The reply body element downloadAttachmentResponse is read straight into a
        ''' downloadAttachmentOutput, as with the upload reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="downloadAttachmentResponse", [Namespace]:="http://services.msg.mss.asip.fr/", Order:=0)>  _
        Public downloadAttachmentResponse1 As Teleservices.ServiceAttachment.downloadAttachmentOutput

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal downloadAttachmentResponse1 As Teleservices.ServiceAttachment.downloadAttachmentOutput)
            MyBase.New
            Me.downloadAttachmentResponse1 = downloadAttachmentResponse1
        End Sub
    End Class
End Namespace
