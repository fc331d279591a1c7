Option Strict Off
Option Explicit On

' Le contrat ServiceAUTH de l'environnement de test et les messages de ses opérations, de la même
' génération que ceux de ServiceAUTH_APCV (Reference.MessagesServiceAUTH.vb), avec les types de
' données de ce dossier.
Namespace ServiceAUTH_APCV_test
    
    ''' <summary>
    ''' The contract name and namespace are what WCF matches at runtime: a client endpoint in
    ''' configuration must name "ServiceAUTH_APCV_test.ServiceAUTH" as its contract, and the SOAP
    ''' body elements are resolved in the given namespace. A proxy built from this interface is the
    ''' entry point for the three operations below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", ConfigurationName:="ServiceAUTH_APCV_test.ServiceAUTH")>  _
    Public Interface ServiceAUTH
        
        ''' <summary>
        ''' Action is empty, so requests carry no SOAP action. ReplyAction "*" lets the client
        ''' accept a reply whatever its action. XmlSerializerFormat makes this operation use
        ''' XmlSerializer instead of DataContractSerializer, and SupportFaults extends that to SOAP
        ''' faults.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function authentifierUtilisateurProximite(ByVal request As authentifierUtilisateurProximiteRequest) As authentifierUtilisateurProximiteResponse
        
        ''' <summary>
        ''' WCF treats a Task-returning method whose name ends in "Async" as the asynchronous form
        ''' of the operation with the same name without the suffix. It is therefore one operation
        ''' with the synchronous method, sharing its request and response messages.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function authentifierUtilisateurProximiteAsync(ByVal request As authentifierUtilisateurProximiteRequest) As System.Threading.Tasks.Task(Of authentifierUtilisateurProximiteResponse)
        
        ''' <summary>
        ''' Same call shape as the authentication operation: one request message in, one response
        ''' message out. The security, context and addressing headers are carried by fields of the
        ''' request class, not by method parameters.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function restituerContexteApCV(ByVal request As restituerContexteApCVRequest) As restituerContexteApCVResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function restituerContexteApCVAsync(ByVal request As restituerContexteApCVRequest) As System.Threading.Tasks.Task(Of restituerContexteApCVResponse)
        
        ''' <summary>
        ''' Third operation of the contract. Its request carries the same three headers as the other
        ''' two requests, so a caller fills the header fields in the same way for every operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function detruireContexteApCV(ByVal request As detruireContexteApCVRequest) As detruireContexteApCVResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function detruireContexteApCVAsync(ByVal request As detruireContexteApCVRequest) As System.Threading.Tasks.Task(Of detruireContexteApCVResponse)
        
    End Interface
    
    ''' <summary>
    ''' IsWrapped:=false puts the single body member directly under the SOAP Body with no wrapper
    ''' element. Fields marked MessageHeader go into the SOAP Header, each under the namespace set
    ''' on its attribute.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class authentifierUtilisateurProximiteRequest
        
        ''' <summary>
        ''' Header in the WS-Security (OASIS wsse) namespace.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        ''' <summary>
        ''' Context header in its own URN namespace. It is one of the three headers that every
        ''' request class of this contract declares.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        ''' <summary>
        ''' WS-Addressing MessageID header sent with the request; each response class declares a
        ''' MessageID header in the same namespace.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' Only one body member exists, so Order 0 simply fixes its position. Its element name and
        ''' namespace come from this attribute, not from the operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public AuthentifierUtilisateurProximiteReq As AuthentifierUtilisateurProximiteReqType
        
        ''' <summary>
        ''' The serializer needs a parameterless constructor to create the instance before it fills
        ''' the fields from an incoming message.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets every header and the body in one call. Each argument is assigned to the field of
        ''' the same name and is not checked.
        ''' </summary>
        Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal AuthentifierUtilisateurProximiteReq As AuthentifierUtilisateurProximiteReqType)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.AuthentifierUtilisateurProximiteReq = AuthentifierUtilisateurProximiteReq
        End Sub
    End Class
    
    ''' <summary>
    ''' The response declares only the addressing header and the body. Security and context headers
    ''' are therefore not read from the reply by this contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class authentifierUtilisateurProximiteResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' Body of the authentication reply, taken from directly under the SOAP Body because the
        ''' message is not wrapped.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public AuthentifierUtilisateurProximiteRep As AuthentifierUtilisateurProximiteRepType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the addressing header and the reply body.
        ''' </summary>
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal AuthentifierUtilisateurProximiteRep As AuthentifierUtilisateurProximiteRepType)
            MyBase.New
            Me.MessageID = MessageID
            Me.AuthentifierUtilisateurProximiteRep = AuthentifierUtilisateurProximiteRep
        End Sub
    End Class
    
    ''' <summary>
    ''' Message layout identical to the authentication request, with three headers in the same
    ''' namespaces. Only the type of the body member differs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class restituerContexteApCVRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' Body element of the context retrieval request, in the same service namespace as the
        ''' other bodies.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public RestituerContexteApCVReq As RestituerContexteApCVReqType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments follow the field order: security, context, message identifier, body.
        ''' </summary>
        Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal RestituerContexteApCVReq As RestituerContexteApCVReqType)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.RestituerContexteApCVReq = RestituerContexteApCVReq
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply of the context retrieval operation, holding one addressing header and one unwrapped
    ''' body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class restituerContexteApCVResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' Body of the context retrieval reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public RestituerContexteApCVRep As RestituerContexteApCVRepType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal RestituerContexteApCVRep As RestituerContexteApCVRepType)
            MyBase.New
            Me.MessageID = MessageID
            Me.RestituerContexteApCVRep = RestituerContexteApCVRep
        End Sub
    End Class
    
    ''' <summary>
    ''' Request of the context deletion operation, with the same header set as the other two
    ''' requests.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class detruireContexteApCVRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")>  _
        Public Security As SecurityHeaderType
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:siram:lps:ctxlps")>  _
        Public ContexteLPS As ContexteLPS
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' Body element of the context deletion request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public DetruireContexteApCVReq As DetruireContexteApCVReqType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all four fields, in the same order as the other request constructors.
        ''' </summary>
        Public Sub New(ByVal Security As SecurityHeaderType, ByVal ContexteLPS As ContexteLPS, ByVal MessageID As AttributedURIType, ByVal DetruireContexteApCVReq As DetruireContexteApCVReqType)
            MyBase.New
            Me.Security = Security
            Me.ContexteLPS = ContexteLPS
            Me.MessageID = MessageID
            Me.DetruireContexteApCVReq = DetruireContexteApCVReq
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply of the context deletion operation. As with the other replies, only the addressing
    ''' header is mapped.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class detruireContexteApCVResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.w3.org/2005/08/addressing")>  _
        Public MessageID As AttributedURIType
        
        ''' <summary>
        ''' Body of the context deletion reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/auth/1/0", Order:=0)>  _
        Public DetruireContexteApCVRep As DetruireContexteApCVRepType
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the addressing header and the deletion reply body.
        ''' </summary>
        Public Sub New(ByVal MessageID As AttributedURIType, ByVal DetruireContexteApCVRep As DetruireContexteApCVRepType)
            MyBase.New
            Me.MessageID = MessageID
            Me.DetruireContexteApCVRep = DetruireContexteApCVRep
        End Sub
    End Class
End Namespace
