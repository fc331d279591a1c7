' Declares a WCF client contract for two SOAP operations. Each comes in a blocking form and a
' Task-returning form that share one Action, so WCF treats each pair as a single wire operation.
' Both forms send the same request message and get back the same response type.
Namespace ServiceIMT
''' <summary>
''' ConfigurationName must equal the contract name in the endpoint configuration, or the client
''' cannot find its endpoint.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.InterRegimes.fr/DeclarationMedecinTraitant", ConfigurationName:="ServiceIMT.DMTService")>  _
Public Interface DMTService
    ''' <summary>
    ''' SupportFaults lets the XmlSerializer read SOAP fault details, and the two known-type entries
    ''' let it handle those identifier types inside the request.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:2.1.0:TeledeclarerMT", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
     System.ServiceModel.ServiceKnownTypeAttribute(GetType(type_identifiant)),  _
     System.ServiceModel.ServiceKnownTypeAttribute(GetType(type_NIR))>  _
    Function TeledeclarerMT(ByVal request As TeledeclarerMTRequest) As TeledeclarerMTResponse

    <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:2.1.0:TeledeclarerMT", ReplyAction:="*")>  _
    Function TeledeclarerMTAsync(ByVal request As TeledeclarerMTRequest) As System.Threading.Tasks.Task(Of TeledeclarerMTResponse)

    ''' <summary>
    ''' Uses a different action version from TeledeclarerMT, so each Action must keep matching its
    ''' own server operation.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:3.0.0:LireMT", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
     System.ServiceModel.ServiceKnownTypeAttribute(GetType(type_identifiant)),  _
     System.ServiceModel.ServiceKnownTypeAttribute(GetType(type_NIR))>  _
    Function LireMT(ByVal request As InfoMTRequest) As InfoMTResponse

    <System.ServiceModel.OperationContractAttribute(Action:="urn:MT:3.0.0:LireMT", ReplyAction:="*")>  _
    Function LireMTAsync(ByVal request As InfoMTRequest) As System.Threading.Tasks.Task(Of InfoMTResponse)
End Interface
End Namespace
