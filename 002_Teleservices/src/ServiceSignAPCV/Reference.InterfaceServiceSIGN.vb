Option Strict Off
Option Explicit On

Namespace ServiceSignAPCV
    
    ''' <summary>
    ''' Signing contract. Client endpoint entries in configuration must reference its
    ''' ConfigurationName.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0", ConfigurationName:="ServiceSignAPCV.ServiceSIGN")>  _
    Public Interface ServiceSIGN
        
        ''' <summary>
        ''' Synchronous call serialized through XmlSerializer, so the Xml attributes on the message
        ''' types drive the wire format. ReplyAction "*" accepts a reply with any action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function signerVitale(ByVal request As signerVitaleRequest) As signerVitaleResponse
        
        ''' <summary>
        ''' Async counterpart that WCF pairs with signerVitale by name. Both carry the same action,
        ''' so a change to one must be made to both.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*")>  _
        Function signerVitaleAsync(ByVal request As signerVitaleRequest) As System.Threading.Tasks.Task(Of signerVitaleResponse)
        
    End Interface
    
    ''' <summary>
    ''' Status code whose XML values are the texts "0" to "4", fixed by XmlEnum rather than by the
    ''' member names. XmlSerializer rejects a received value outside that set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Enum CodeStatutSignerVitaleType
        
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0
        
        <System.Xml.Serialization.XmlEnumAttribute("1")>  _
        Item1
        
        <System.Xml.Serialization.XmlEnumAttribute("2")>  _
        Item2
        
        <System.Xml.Serialization.XmlEnumAttribute("3")>  _
        Item3
        
        <System.Xml.Serialization.XmlEnumAttribute("4")>  _
        Item4
        
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/apcv/sign/1/0")>  _
    Public Enum TypeFactureType
        
        ''' <summary>
        ''' These members have no XmlEnum attribute, so their names R, T and D are the values
        ''' written and read, and renaming one changes the value on the wire.
        ''' </summary>
        R
        
        T
        
        D
        
    End Enum
    
End Namespace
