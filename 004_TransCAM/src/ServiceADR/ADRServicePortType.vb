' Defines a WCF service contract with one operation, acquerirLesDroits, whose request and response
' are serialized with XmlSerializer.
Option Strict Off
Option Explicit On


Namespace ServiceADR
    
    ''' <summary>
    ''' Client endpoint configuration must use this ConfigurationName.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ServiceADR.ADRServicePortType", [Namespace]:="urn:service.web.WD.cnamts.fr")>  _
    Public Interface ADRServicePortType
        
        ''' <summary>
        ''' ReplyAction "*" accepts any reply action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:adr:1.1.0:acquerirLesDroits", ReplyAction:="*")>  _
        <System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function acquerirLesDroits(ByVal request As acquerirLesDroitsRequest) As acquerirLesDroitsResponse
    End Interface
    
End Namespace
