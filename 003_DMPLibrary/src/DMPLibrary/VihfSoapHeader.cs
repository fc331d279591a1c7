/*
 * Wraps an XML element as a WCF SOAP header: its local name and namespace name the header element,
 * and its inner XML is written verbatim as the header's content.
 */
using System;
using System.ServiceModel.Channels;
using System.Xml;

namespace DMPLibrary
{
    public class VihfSoapHeader : MessageHeader
    {
        public string headerValue;
        public VihfSoapHeader(XmlDocument value)        
        {
            Name = value.DocumentElement.LocalName;
            Namespace = value.DocumentElement.NamespaceURI;
            this.headerValue = value.DocumentElement.InnerXml;
        }
        public VihfSoapHeader(System.Xml.XmlElement value)
        {
            Name = value.Name;
            Namespace = value.NamespaceURI;
            // A qualified name such as "saml:Assertion" becomes "Assertion", matching the
            // LocalName used by the other constructor.
            if (value.Prefix.Length > 0) Name = Name.Replace(value.Prefix + ":", "");
            this.headerValue = value.InnerXml;
        }

        public override string Name
        {
            get;
        }

        public override string Namespace
        {
            get;
        }

        protected override void OnWriteHeaderContents(System.Xml.XmlDictionaryWriter writer, MessageVersion messageVersion)
        {
            // Written raw and unescaped; only the root's children are carried, not the root
            // element's own attributes.
            writer.WriteRaw(headerValue);
        }
    }
}
