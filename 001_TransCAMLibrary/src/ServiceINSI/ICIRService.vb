' Declares a WCF client contract for two request/response operations, each in a blocking form and
' a Task-returning form that share one Action. The blocking forms declare a typed fault named
' Erreur. A server fault with that name and namespace therefore reaches the caller as a
' FaultException of type_erreur, whose Detail holds the parsed error, rather than as an untyped
' FaultException.
Namespace ServiceINSI
''' <summary>
''' ConfigurationName must match the contract name in the endpoint configuration. The contract
''' namespace becomes part of the qualified names of every message, so changing either one breaks
''' the binding to the server.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.cnamts.fr/webservice", ConfigurationName:="ServiceINSI.ICIRService")>  _
Public Interface ICIRService
    
    '''<remarks/>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecCarteVitale", ReplyAction:="*"),  _
     System.ServiceModel.FaultContractAttribute(GetType(type_erreur), Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecCarteVitale", Name:="Erreur", [Namespace]:="urn:siram"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function rechercherInsAvecCarteVitale(ByVal request As rechercherInsAvecCarteVitale) As rechercherInsAvecCarteVitaleResponse
    
    '''<remarks/>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecCarteVitale", ReplyAction:="*")>  _
    Function rechercherInsAvecCarteVitaleAsync(ByVal request As rechercherInsAvecCarteVitale) As System.Threading.Tasks.Task(Of rechercherInsAvecCarteVitaleResponse)
    
    '''<remarks/>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecTraitsIdentite", ReplyAction:="*"),  _
     System.ServiceModel.FaultContractAttribute(GetType(type_erreur), Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecTraitsIdentite", Name:="Erreur", [Namespace]:="urn:siram"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function rechercherInsAvecTraitsIdentite(ByVal request As rechercherInsAvecTraitsIdentite) As rechercherInsAvecTraitsIdentiteResponse
    
    '''<remarks/>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:ServiceIdentiteCertifiee:1.0.0:rechercherInsAvecTraitsIdentite", ReplyAction:="*")>  _
    Function rechercherInsAvecTraitsIdentiteAsync(ByVal request As rechercherInsAvecTraitsIdentite) As System.Threading.Tasks.Task(Of rechercherInsAvecTraitsIdentiteResponse)
End Interface
End Namespace
