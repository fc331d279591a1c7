' Declares the client-side WCF contract for one SOAP operation that sends an
' acquerirLesDroitsRequest and gets back an acquerirLesDroitsResponse, in a blocking form and a
' Task-based form.
Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace ServiceADR
    
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     ServiceContractAttribute([Namespace]:="urn:service.web.WD.cnamts.fr", ConfigurationName:="ServiceADR.ADRServicePortType")>  _
    Public Interface ADRServicePortType
        
        <OperationContractAttribute(Action:="urn:adr:1.1.0:acquerirLesDroits", ReplyAction:="*"),  _
         XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function acquerirLesDroits(ByVal request As acquerirLesDroitsRequest) As acquerirLesDroitsResponse
        
        ''' <summary>
        ''' Uses the same Action as the blocking call, so both map to one service operation; the
        ''' caller awaits the returned Task for the response.
        ''' </summary>
        <OperationContractAttribute(Action:="urn:adr:1.1.0:acquerirLesDroits", ReplyAction:="*")>  _
        Function acquerirLesDroitsAsync(ByVal request As acquerirLesDroitsRequest) As System.Threading.Tasks.Task(Of acquerirLesDroitsResponse)
    End Interface
    
End Namespace
