Namespace ServiceINSI
'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.w3.org/2000/09/xmldsig#", IncludeInSchema:=false)>  _
Public Enum ItemsChoiceType2
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("##any:")>  _
    [Item]
    
    '''<remarks/>
    KeyName
    
    '''<remarks/>
    KeyValue
    
    '''<remarks/>
    MgmtData
    
    '''<remarks/>
    PGPData
    
    '''<remarks/>
    RetrievalMethod
    
    '''<remarks/>
    SPKIData
    
    '''<remarks/>
    X509Data
End Enum
End Namespace
