using System;
using System.Diagnostics;
using System.Xml.Serialization;
using DMPLibrary.SoapService;


namespace DMPLibrary.SoapService {
    [Serializable()]
    [DebuggerStepThrough()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="urn:hl7-org:v3")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233")]
    public class PRPA_IN201314UV02 : PRPA_IN201314UV02MCCI_MT000100UV01Message {
        
        private string iTSVersionField;

        public PRPA_IN201314UV02()
        {
            this.iTSVersionField = "XML_1.0";
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ITSVersion
        {
            get
            {
                return this.iTSVersionField;
            }
            set
            {
                this.iTSVersionField = value;
            }
        }
    }
}
