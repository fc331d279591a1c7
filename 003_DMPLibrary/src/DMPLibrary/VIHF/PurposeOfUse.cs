/*
 * Turns a tPurposeOfUse access mode into an HL7 v3 coded value (code, code system, code system
 * name and display label) and renders it either as an XmlElement of a given document or as a
 * literal XML string.
 */
using System.Linq;
using System.Xml;

namespace DMPLibrary.VIHF
{
    public class PurposeOfUse
    {
        public tPurposeOfUse use;

        string code;
        string codeSystem;
        string codeSystemName;
        string displayName;

        /// <summary>
        /// The code system and its name are the same for every mode; only code and displayName
        /// depend on use, and any value other than the three handled leaves both null.
        /// </summary>
        public PurposeOfUse(tPurposeOfUse use)
        {
            codeSystem = "1.2.250.1.213.1.1.4.248";
            codeSystemName = "modes acces VIHF 1.0";           
            this.use = use;
            switch (use)
            {
                case tPurposeOfUse.Bris_De_Glace:
                    code = "bris_de_glace";
                    displayName = "Accès en bris de glace";

                    break;
                case tPurposeOfUse.Centre_15:
                    code = "centre_15";
                    displayName = "Accès par un centre de régulation médicale";
                    break;
                case tPurposeOfUse.Normal:
                    code = "normal";
                    displayName = "Accès normal";
                    break;
                default:
                    break;
            }

        }

        /// <summary>
        /// The element is created by document but not inserted into it; the caller must append it
        /// where it belongs.
        /// </summary>
        public XmlNode getXmlElement(XmlDocument document)
        {
            var xmlelement = document.CreateElement("PurposeOfUse", "urn:hl7-org:v3");
            var att_code = document.CreateAttribute("code");
            att_code.Value =  code;
            var att_codeSystem = document.CreateAttribute("codeSystem");
            att_codeSystem.Value =  codeSystem;
            var att_codeSystemName = document.CreateAttribute("codeSystemName");
            att_codeSystemName.Value =  codeSystemName;
            var att_displayNAme = document.CreateAttribute("displayName");
            att_displayNAme.Value =  displayName;
            // Created with the xsi prefix and the XML Schema instance namespace, so the writer
            // emits the matching namespace declaration; CE is the HL7 coded-element type.
            var att_type = document.CreateAttribute("xsi", "type", "http://www.w3.org/2001/XMLSchema-instance");
            att_type.Value =  "CE";

            xmlelement.Attributes.Append(att_code);
            xmlelement.Attributes.Append(att_codeSystem);
            xmlelement.Attributes.Append(att_codeSystemName);
            xmlelement.Attributes.Append(att_displayNAme);
            xmlelement.Attributes.Append(att_type);
            return xmlelement;
           
        }

        public override string ToString()
        {
            // Unlike getXmlElement, this text uses the xsi prefix without declaring it, so it is
            // well-formed only inside an element that declares xsi; a null code or displayName
            // comes out as an empty attribute.
            return string.Format("<PurposeOfUse xmlns=\"urn:hl7-org:v3\" code=\"{0}\" codeSystem=\"{1}\" codeSystemName=\"{2}\" displayName=\"{3}\" xsi:type=\"CE\" />", code, codeSystem, codeSystemName, displayName);
        }
    }
}
