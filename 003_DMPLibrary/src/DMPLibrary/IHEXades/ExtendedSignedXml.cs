using System.Security.Cryptography.Xml;
using System.Xml;

namespace DMPLibrary.IHEXades
{
    /// <summary>
    /// The XAdES signature of an IHE document submission. While it is computed, the signature
    /// references elements that stand only in its own objects (the IHE manifest, #IHEManifest);
    /// this class finds them there by their Id, as they will stand in the signature: inside an
    /// Object of the xmldsig namespace, so that their digest is taken with the namespaces they
    /// have there and a verifier finds the same.
    /// </summary>
    public class ExtendedSignedXml : Microsoft.Xades.XadesSignedXml
    {
        public override XmlElement GetIdElement(XmlDocument document, string idValue)
        {
            XmlElement elt = base.GetIdElement(document, idValue);
            if (elt != null)
                return elt;
            foreach (DataObject objet in Signature.ObjectList)
            {
                XmlDocument contexte = new XmlDocument();
                contexte.PreserveWhitespace = true;
                XmlElement objetElt = contexte.CreateElement("Object", SignedXml.XmlDsigNamespaceUrl);
                contexte.AppendChild(objetElt);
                foreach (XmlNode noeud in objet.Data)
                    objetElt.AppendChild(contexte.ImportNode(noeud, true));
                if ((elt = base.GetIdElement(contexte, idValue)) != null)
                    return elt;
            }
            return null;
        }
    }
}
