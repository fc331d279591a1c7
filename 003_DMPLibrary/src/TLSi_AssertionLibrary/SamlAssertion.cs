/*
 * Builds a SAML 2.0 assertion as XML and can sign it with an enveloped XML signature.
 * SamlAssertion.build assembles the Issuer, Subject and AuthnStatement and an optional
 * AttributeStatement made from SamlAttribute objects, then loads the result into an XmlDocument.
 * When signing is asked for and a provider is set, build hands the document to
 * XmlSignature.Envelopper. Envelopper digests the canonical assertion, builds and canonicalises a
 * SignedInfo, gets its signature from the provider's Signer and inserts the Signature after the
 * Issuer.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace TLSi_AssertionLibrary
{
    /// <summary>A named attribute of an assertion, with one or more values.</summary>
    public class SamlAttribute
    {
        public string Name;
        /// <summary>
        /// Values keep the order they were given in, and build writes one AttributeValue element
        /// for each value.
        /// </summary>
        public List<string> Values = new List<string>();

        public SamlAttribute(string name, params string[] values)
        {
            Name = name;
            Values.AddRange(values);
        }
    }

    public class SamlAttributeStatement
    {
        /// <summary>
        /// build writes the attributes in list order; an empty list makes build leave out the
        /// AttributeStatement element.
        /// </summary>
        public List<SamlAttribute> Attributes = new List<SamlAttribute>();

        public void addAttribute(SamlAttribute attribute)
        {
            Attributes.Add(attribute);
        }
    }

    /// <summary>
    /// Builds a SAML 2.0 assertion, signed (enveloped XML signature) by the signature provider
    /// when asked.
    /// </summary>
    public class SamlAssertion
    {
        public static readonly XNamespace saml = "urn:oasis:names:tc:SAML:2.0:assertion";
        private readonly SignatureProvider provider;

        public SamlAttributeStatement AttributeStatement { get; set; }

        public SamlAssertion(SignatureProvider provider)
        {
            this.provider = provider;
        }

        /// <summary>
        /// issuer names who asserts, nameId whom it is about (in nameIdFormat when given),
        /// authnContext how the subject was authenticated (the card type). apcv marks an assertion
        /// of the Vitale card application rather than of the card.
        /// </summary>
        public XDocument build(bool aSigner, string nameIdFormat, string issuer, string authnContext, string nameId, DateTime issueInstant, bool apcv)
        {
            // The ID is an underscore followed by 32 hex digits, since an XML ID must not start
            // with a digit; the signature's Reference URI later points at this same id.
            string id = "_" + Guid.NewGuid().ToString("N");
            // T and Z are copied as literal characters, so the clock fields are written as the
            // DateTime holds them, with a Z appended.
            string instant = issueInstant.ToString("yyyy-MM-ddTHH:mm:ssZ");
            XElement subjectName = new XElement(saml + "NameID", nameId);
            if (!string.IsNullOrEmpty(nameIdFormat))
                subjectName.SetAttributeValue("Format", nameIdFormat);
            XElement assertion = new XElement(saml + "Assertion",
                new XAttribute(XNamespace.Xmlns + "saml2", saml.NamespaceName),
                new XAttribute("ID", id),
                new XAttribute("IssueInstant", instant),
                new XAttribute("Version", "2.0"),
                new XElement(saml + "Issuer", issuer),
                new XElement(saml + "Subject", subjectName),
                new XElement(saml + "AuthnStatement",
                    new XAttribute("AuthnInstant", instant),
                    new XElement(saml + "AuthnContext",
                        new XElement(saml + "AuthnContextClassRef", apcv ? "APCV" : authnContext))));
            if (AttributeStatement != null && AttributeStatement.Attributes.Count > 0)
            {
                XElement statement = new XElement(saml + "AttributeStatement");
                foreach (SamlAttribute a in AttributeStatement.Attributes)
                {
                    XElement attribute = new XElement(saml + "Attribute", new XAttribute("Name", a.Name));
                    foreach (string v in a.Values)
                        attribute.Add(new XElement(saml + "AttributeValue", v));
                    statement.Add(attribute);
                }
                assertion.Add(statement);
            }
            XmlDocument doc = new XmlDocument();
            // Whitespace is preserved so that the bytes that are digested and signed are the same
            // ones serialised afterwards.
            doc.PreserveWhitespace = true;
            doc.Load(assertion.CreateReader());
            // When aSigner is false or there is no provider, the assertion is returned unsigned.
            if (aSigner && provider != null)
                XmlSignature.Envelopper(doc.DocumentElement, id, provider.Signer, provider.SignatureAlgorithm, provider.KeyInfo);
            // The document is parsed back with its whitespace kept; reformatting it would change
            // its canonical form and no longer match the digest.
            return XDocument.Parse(doc.OuterXml, LoadOptions.PreserveWhitespace);
        }

        /// <summary>The provider's signature (base64) of data.</summary>
        public string signData(string data)
        {
            // This calls the provider directly, so a provider must have been given.
            return provider.Signer(data);
        }
    }

    /// <summary>Enveloped XML signature (exclusive canonicalization, SHA-256 digest).</summary>
    internal static class XmlSignature
    {
        private const string ds = "http://www.w3.org/2000/09/xmldsig#";
        private const string excC14n = "http://www.w3.org/2001/10/xml-exc-c14n#";

        /// <summary>
        /// The node is copied into a document of its own so that exclusive canonicalisation covers
        /// only that subtree and the namespaces it uses; the transform's output stream is then read
        /// into a byte array.
        /// </summary>
        private static byte[] Canonique(XmlNode node)
        {
            XmlDocument d = new XmlDocument();
            d.PreserveWhitespace = true;
            d.AppendChild(d.ImportNode(node, true));
            XmlDsigExcC14NTransform t = new XmlDsigExcC14NTransform();
            t.LoadInput(d);
            using (Stream s = (Stream)t.GetOutput(typeof(Stream)))
            using (MemoryStream m = new MemoryStream())
            {
                s.CopyTo(m);
                return m.ToArray();
            }
        }

        /// <summary>
        /// Signs root (whose ID attribute is id) with signer, which gets the canonical SignedInfo
        /// and gives the base64 signature, and puts the Signature after the root's first child
        /// (the Issuer).
        /// </summary>
        public static void Envelopper(XmlElement root, string id, Func<string, string> signer, string algorithm, string keyInfoXml)
        {
            string digest;
            using (SHA256 sha = SHA256.Create())
                digest = Convert.ToBase64String(sha.ComputeHash(Canonique(root)));
            // SignedInfo names the caller's signature algorithm URI and references the root by its
            // ID, with the enveloped-signature and exclusive c14n transforms and a SHA-256 digest.
            string signedInfo = "<ds:SignedInfo xmlns:ds=\"" + ds + "\">"
                + "<ds:CanonicalizationMethod Algorithm=\"" + excC14n + "\"></ds:CanonicalizationMethod>"
                + "<ds:SignatureMethod Algorithm=\"" + algorithm + "\"></ds:SignatureMethod>"
                + "<ds:Reference URI=\"#" + id + "\"><ds:Transforms>"
                + "<ds:Transform Algorithm=\"http://www.w3.org/2000/09/xmldsig#enveloped-signature\"></ds:Transform>"
                + "<ds:Transform Algorithm=\"" + excC14n + "\"></ds:Transform></ds:Transforms>"
                + "<ds:DigestMethod Algorithm=\"http://www.w3.org/2001/04/xmlenc#sha256\"></ds:DigestMethod>"
                + "<ds:DigestValue>" + digest + "</ds:DigestValue></ds:Reference></ds:SignedInfo>";
            XmlDocument si = new XmlDocument();
            si.PreserveWhitespace = true;
            si.LoadXml(signedInfo);
            // The signer receives the canonical SignedInfo decoded as UTF-8 text, and its base64
            // result is placed unchanged in SignatureValue.
            string valeur = signer(Encoding.UTF8.GetString(Canonique(si.DocumentElement)));

            XmlDocument doc = root.OwnerDocument;
            XmlElement signature = doc.CreateElement("ds", "Signature", ds);
            signature.AppendChild(doc.ImportNode(si.DocumentElement, true));
            XmlElement sv = doc.CreateElement("ds", "SignatureValue", ds);
            sv.InnerText = valeur;
            signature.AppendChild(sv);
            if (!string.IsNullOrEmpty(keyInfoXml))
            {
                XmlDocument ki = new XmlDocument();
                // The wrapper also declares ds as the default namespace, so unprefixed elements in
                // keyInfoXml fall into the signature namespace; a fragment that is not well formed
                // makes LoadXml throw.
                ki.LoadXml("<ds:KeyInfo xmlns:ds=\"" + ds + "\" xmlns=\"" + ds + "\">" + keyInfoXml + "</ds:KeyInfo>");
                signature.AppendChild(doc.ImportNode(ki.DocumentElement, true));
            }
            // In an assertion from build the first child is Issuer, so the Signature lands right
            // after it; a root with no children gets the Signature as its only child.
            if (root.FirstChild != null)
                root.InsertAfter(signature, root.FirstChild);
            else
                root.AppendChild(signature);
        }
    }
}
