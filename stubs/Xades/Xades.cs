// Stand-in for Microsoft.Xades: XAdES-BES signatures (ETSI TS 101 903, v1.3.2) over the .NET
// SignedXml. Only what 003's document feed calls: the qualifying properties (signing time,
// signing certificates, implied signature policy) added to a signature as an object that the
// signature references, and the checks of such a signature.
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;

namespace Microsoft.Xades
{
    /// <summary>The checks XadesCheckSignature runs.</summary>
    [Flags]
    public enum XadesCheckSignatureMasks
    {
        CheckXmldsigSignature = 0x01,
        CheckSameCertificate = 0x02,
        CheckQualifyingPropertiesTarget = 0x04,
        CheckQualifyingProperties = 0x08,
    }

    public class DigestMethod
    {
        public string Algorithm;
    }

    public class CertDigest
    {
        public DigestMethod DigestMethod = new DigestMethod();
        public byte[] DigestValue;
    }

    public class IssuerSerial
    {
        public string X509IssuerName;
        public string X509SerialNumber;
    }

    /// <summary>One certificate of the signer's chain: its digest and its issuer and serial number.</summary>
    public class Cert
    {
        public CertDigest CertDigest = new CertDigest();
        public IssuerSerial IssuerSerial = new IssuerSerial();
    }

    public class SigningCertificate
    {
        public List<Cert> CertCollection = new List<Cert>();
    }

    public class SignaturePolicyIdentifier
    {
        public bool SignaturePolicyImplied;
    }

    public class SignedSignatureProperties
    {
        public DateTime SigningTime;
        public SigningCertificate SigningCertificate = new SigningCertificate();
        public SignaturePolicyIdentifier SignaturePolicyIdentifier = new SignaturePolicyIdentifier();
    }

    public class SignedProperties
    {
        public string Id;
        public SignedSignatureProperties SignedSignatureProperties = new SignedSignatureProperties();
    }

    public class QualifyingProperties
    {
        /// <summary>The signature these properties qualify, as "#" and its Id.</summary>
        public string Target;
        public SignedProperties SignedProperties = new SignedProperties();
    }

    public class XadesObject
    {
        public QualifyingProperties QualifyingProperties = new QualifyingProperties();
    }

    /// <summary>
    /// A SignedXml that carries XAdES qualifying properties: AddXadesObject writes them into an
    /// object of the signature and adds the reference to their signed part, which the signature
    /// then covers.
    /// </summary>
    public class XadesSignedXml : SignedXml
    {
        public const string XadesNamespaceUri = "http://uri.etsi.org/01903/v1.3.2#";
        public const string SignedPropertiesType = "http://uri.etsi.org/01903#SignedProperties";

        private XmlDocument xadesDocument;

        public XadesSignedXml() : base()
        {
        }

        public void AddXadesObject(XadesObject xadesObject)
        {
            SignedProperties proprietes = xadesObject.QualifyingProperties.SignedProperties;
            // The Id must be an XML name for SignedXml to find it: it starts with a letter.
            if (string.IsNullOrEmpty(proprietes.Id))
                proprietes.Id = "SignedProperties-" + Signature.Id;

            // The properties are built inside an Object in the xmldsig namespace, so that their
            // digest is taken with the namespaces they have once in the signature.
            xadesDocument = new XmlDocument();
            xadesDocument.PreserveWhitespace = true;
            XmlElement objet = xadesDocument.CreateElement("Object", XmlDsigNamespaceUrl);
            xadesDocument.AppendChild(objet);
            XmlElement qualifying = xadesDocument.CreateElement("xades", "QualifyingProperties", XadesNamespaceUri);
            qualifying.SetAttribute("Target", xadesObject.QualifyingProperties.Target);
            objet.AppendChild(qualifying);
            XmlElement signed = Ajouter(qualifying, "SignedProperties");
            signed.SetAttribute("Id", proprietes.Id);
            XmlElement proprietesSignature = Ajouter(signed, "SignedSignatureProperties");
            Ajouter(proprietesSignature, "SigningTime").InnerText = XmlConvert.ToString(proprietes.SignedSignatureProperties.SigningTime, XmlDateTimeSerializationMode.RoundtripKind);
            XmlElement certificats = Ajouter(proprietesSignature, "SigningCertificate");
            foreach (Cert cert in proprietes.SignedSignatureProperties.SigningCertificate.CertCollection)
            {
                XmlElement certElt = Ajouter(certificats, "Cert");
                XmlElement digest = Ajouter(certElt, "CertDigest");
                AjouterDsig(digest, "DigestMethod", null).SetAttribute("Algorithm", cert.CertDigest.DigestMethod.Algorithm);
                AjouterDsig(digest, "DigestValue", Convert.ToBase64String(cert.CertDigest.DigestValue));
                XmlElement issuer = Ajouter(certElt, "IssuerSerial");
                AjouterDsig(issuer, "X509IssuerName", cert.IssuerSerial.X509IssuerName);
                AjouterDsig(issuer, "X509SerialNumber", cert.IssuerSerial.X509SerialNumber);
            }
            XmlElement politique = Ajouter(proprietesSignature, "SignaturePolicyIdentifier");
            if (proprietes.SignedSignatureProperties.SignaturePolicyIdentifier.SignaturePolicyImplied)
                Ajouter(politique, "SignaturePolicyImplied");

            DataObject donnees = new DataObject();
            donnees.Data = objet.ChildNodes;
            AddObject(donnees);

            Reference reference = new Reference("#" + proprietes.Id);
            reference.Type = SignedPropertiesType;
            reference.DigestMethod = XmlDsigSHA1Url;
            AddReference(reference);
        }

        private static XmlElement Ajouter(XmlElement parent, string nom)
        {
            XmlElement elt = parent.OwnerDocument.CreateElement("xades", nom, XadesNamespaceUri);
            parent.AppendChild(elt);
            return elt;
        }

        private static XmlElement AjouterDsig(XmlElement parent, string nom, string valeur)
        {
            XmlElement elt = parent.OwnerDocument.CreateElement(nom, XmlDsigNamespaceUrl);
            if (valeur != null)
                elt.InnerText = valeur;
            parent.AppendChild(elt);
            return elt;
        }

        /// <summary>
        /// Finds the signed properties while the signature is computed, when they stand only in
        /// the object this class built.
        /// </summary>
        public override XmlElement GetIdElement(XmlDocument document, string idValue)
        {
            XmlElement elt = base.GetIdElement(document, idValue);
            if (elt == null && xadesDocument != null)
                elt = base.GetIdElement(xadesDocument, idValue);
            return elt;
        }

        /// <summary>The qualifying properties among the objects of the signature, or null.</summary>
        private XmlElement trouverQualifyingProperties()
        {
            foreach (DataObject objet in Signature.ObjectList)
            {
                foreach (XmlNode noeud in objet.Data)
                {
                    if (noeud is XmlElement && noeud.LocalName == "QualifyingProperties" && noeud.NamespaceURI == XadesNamespaceUri)
                        return (XmlElement)noeud;
                }
            }
            return null;
        }

        /// <summary>
        /// Runs the checks asked for and returns true; the first that fails throws a
        /// CryptographicException that says which.
        /// </summary>
        public bool XadesCheckSignature(XadesCheckSignatureMasks masks)
        {
            XmlElement qualifying = trouverQualifyingProperties();
            XmlNamespaceManager ns = new XmlNamespaceManager(new NameTable());
            ns.AddNamespace("xades", XadesNamespaceUri);
            ns.AddNamespace("ds", XmlDsigNamespaceUrl);

            if ((masks & XadesCheckSignatureMasks.CheckXmldsigSignature) != 0 && !CheckSignature())
                throw new CryptographicException("XAdES : la signature XML-DSig n'est pas valide");

            if ((masks & XadesCheckSignatureMasks.CheckQualifyingProperties) != 0)
            {
                XmlElement signed = qualifying == null ? null : (XmlElement)qualifying.SelectSingleNode("xades:SignedProperties", ns);
                bool reference = false;
                if (signed != null)
                {
                    foreach (Reference r in SignedInfo.References)
                        if (r.Uri == "#" + signed.GetAttribute("Id") && r.Type == SignedPropertiesType)
                            reference = true;
                }
                if (!reference)
                    throw new CryptographicException("XAdES : les propriétés signées manquent ou la signature ne les couvre pas");
            }

            if ((masks & XadesCheckSignatureMasks.CheckQualifyingPropertiesTarget) != 0
                && (qualifying == null || qualifying.GetAttribute("Target") != "#" + Signature.Id))
                throw new CryptographicException("XAdES : les propriétés ne visent pas cette signature");

            if ((masks & XadesCheckSignatureMasks.CheckSameCertificate) != 0)
            {
                // The certificate of the KeyInfo must be the first one the signed properties name.
                X509Certificate2 certificat = null;
                foreach (KeyInfoClause clause in KeyInfo)
                {
                    KeyInfoX509Data data = clause as KeyInfoX509Data;
                    if (data != null && data.Certificates != null && data.Certificates.Count > 0)
                        certificat = (X509Certificate2)data.Certificates[0];
                }
                XmlNode digest = qualifying == null ? null : qualifying.SelectSingleNode(".//xades:Cert/xades:CertDigest/ds:DigestValue", ns);
                if (certificat == null || digest == null || digest.InnerText != Convert.ToBase64String(certificat.GetCertHash()))
                    throw new CryptographicException("XAdES : le certificat de la signature n'est pas celui des propriétés signées");
            }
            return true;
        }
    }
}
