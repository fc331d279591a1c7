Namespace ServiceIMT
'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
Public Enum long_civilite
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("1")>  _
    [Item1]
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("2")>  _
    [Item2]
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("3")>  _
    [Item3]
End Enum

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
Public Enum type_modeUseSecure
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("1")>  _
    [Item1]
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("2")>  _
    [Item2]
End Enum

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
Public Enum type_nature
    
    '''<remarks/>
    R
    
    '''<remarks/>
    T
    
    '''<remarks/>
    S
    
    '''<remarks/>
    M
    
    '''<remarks/>
    V
    
    '''<remarks/>
    W
    
    '''<remarks/>
    Q
    
    '''<remarks/>
    D
End Enum

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
Public Enum type_type_carte
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("1")>  _
    [Item1]
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("2")>  _
    [Item2]
End Enum

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sesam-vitale.fr/XMLschemas/Vitale")>  _
Public Enum type_version_masque
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("0D")>  _
    [Item0D]
    
    '''<remarks/>
    <System.Xml.Serialization.XmlEnumAttribute("0E")>  _
    [Item0E]
End Enum
End Namespace
