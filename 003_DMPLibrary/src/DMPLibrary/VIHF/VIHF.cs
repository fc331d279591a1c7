/*
 * Builds a SAML 2.0 assertion in a fresh XmlDocument from the public fields and the roles added
 * through addRole, then signs it in place. getVIHFXmlElement writes Issuer, Subject,
 * AuthnStatement and an AttributeStatement, with every attribute made by Attribut on top of
 * Ajouter, so each element carries the saml2 prefix and namespace. Signing goes through
 * TLSi_AssertionLibrary.XmlSignature.Envelopper, with the CPS factory's signData when useCPS is
 * set and a factory exists, and otherwise with an RSA-SHA256 delegate over the certificate's
 * private key. With neither, the assertion comes back unsigned. All fields and roles must be set
 * before the call.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace DMPLibrary.VIHF
{
    /// <summary>Why the DMP is accessed.</summary>
    public enum tPurposeOfUse
    {
        Normal,
        Bris_De_Glace,
        Centre_15
    }

    /// <summary>
    /// The identification assertion (VIHF) that goes with each DMP call: a SAML 2.0 assertion
    /// naming the user, their roles and structure, the patient and the software, signed with the
    /// user's certificate.
    /// </summary>
    public class VIHF
    {
        private const string saml = "urn:oasis:names:tc:SAML:2.0:assertion";
        private const string xsi = "http://www.w3.org/2001/XMLSchema-instance";

        public string NameId;
        public string Issuer;
        public string Secteur_Activite;
        public string Identifiant_Structure;
        public string LPS_Version;
        public string LPS_ID;
        public string LPS_ID_HOMOLOGATION_DMP;
        public string LPS_Nom;
        /// <summary>
        /// When this is null, no purposeofuse attribute is written.
        /// </summary>
        public PurposeOfUse purposeOfuse;
        public string modeAccesRaison;
        public bool connexionSecrete;
        public string Ressource_Id;
        public string Ressource_URN;
        /// <summary>
        /// Roles are never removed, so each call writes every role added so far on this instance.
        /// </summary>
        private readonly List<Role> roles = new List<Role>();

        public void addRole(Role role)
        {
            roles.Add(role);
        }

        /// <summary>
        /// The signed assertion. addId adds the user's identifier as an attribute; useCPS signs
        /// through the CPS card (CommonServices.factory), else with the certificate's private key.
        /// </summary>
        public XmlElement getVIHFXmlElement(X509Certificate2 certificat, bool addId, bool useCPS, DateTime date)
        {
            XmlDocument doc = new XmlDocument();
            doc.PreserveWhitespace = true;
            // The "_" prefix keeps the ID a valid XML NCName, because the 32 hex digits of the "N"
            // format may begin with a digit.
            string id = "_" + Guid.NewGuid().ToString("N");
            // The date is formatted as given, and the Z is a literal. Nothing converts the date,
            // so it reads as UTC only if the caller passes a UTC date.
            string instant = date.ToString("yyyy-MM-ddTHH:mm:ssZ");
            XmlElement assertion = doc.CreateElement("saml2", "Assertion", saml);
            doc.AppendChild(assertion);
            // Declared here, so the form signed (canonical, from the tree) is also the one received.
            assertion.SetAttribute("xmlns:xsi", xsi);
            assertion.SetAttribute("ID", id);
            assertion.SetAttribute("IssueInstant", instant);
            assertion.SetAttribute("Version", "2.0");
            Ajouter(assertion, "Issuer", Issuer).SetAttribute("Format", "urn:oasis:names:tc:SAML:1.1:nameid-format:X509SubjectName");
            XmlElement subject = Ajouter(assertion, "Subject", null);
            Ajouter(subject, "NameID", NameId).SetAttribute("Format", "urn:oasis:names:tc:SAML:1.1:nameid-format:unspecified");
            XmlElement authn = Ajouter(assertion, "AuthnStatement", null);
            authn.SetAttribute("AuthnInstant", instant);
            Ajouter(Ajouter(authn, "AuthnContext", null), "AuthnContextClassRef", "urn:oasis:names:tc:SAML:2.0:ac:classes:TLSClient");

            XmlElement attributs = Ajouter(assertion, "AttributeStatement", null);
            Attribut(attributs, "VIHF_Version", "3.0");
            Attribut(attributs, "Authentification_Mode", useCPS ? "DIRECTE" : "INDIRECTE_RENFORCEE");
            if (addId)
                Attribut(attributs, "urn:oasis:names:tc:xspa:1.0:subject:subject-id", NameId);
            // A single role Attribute holds every role, each as its own AttributeValue. With no
            // roles added, the Attribute has a Name and no value.
            XmlElement role = Attribut(attributs, "urn:oasis:names:tc:xacml:2.0:subject:role", null);
            foreach (Role r in roles)
            {
                XmlElement valeur = Ajouter(role, "AttributeValue", null);
                // The Role element is in the HL7 v3 namespace without a prefix, so it declares
                // that namespace as the default on itself.
                XmlElement ce = doc.CreateElement("Role", "urn:hl7-org:v3");
                ce.SetAttribute("code", r.code);
                ce.SetAttribute("codeSystem", r.codeSystem);
                ce.SetAttribute("displayName", r.displayName);
                // Named with its prefix, as PurposeOfUse does, so the signed form is the one sent.
                XmlAttribute type = doc.CreateAttribute("xsi", "type", xsi);
                type.Value = "CE";
                ce.SetAttributeNode(type);
                valeur.AppendChild(ce);
            }
            Attribut(attributs, "Secteur_Activite", Secteur_Activite);
            Attribut(attributs, "Identifiant_Structure", Identifiant_Structure);
            if (purposeOfuse != null)
                Ajouter(Attribut(attributs, "urn:oasis:names:tc:xspa:1.0:subject:purposeofuse", null), "AttributeValue", null).AppendChild(purposeOfuse.getXmlElement(doc));
            if (!string.IsNullOrEmpty(modeAccesRaison))
                Attribut(attributs, "Mode_Acces_Raison", modeAccesRaison);
            if (!string.IsNullOrEmpty(Ressource_Id))
                Attribut(attributs, "urn:oasis:names:tc:xacml:2.0:resource:resource-id", Ressource_Id);
            // From here, a null field still produces its Attribute: Attribut writes the Name and
            // skips the AttributeValue.
            Attribut(attributs, "Ressource_URN", Ressource_URN);
            Attribut(attributs, "LPS_Nom", LPS_Nom);
            Attribut(attributs, "LPS_Version", LPS_Version);
            Attribut(attributs, "LPS_ID", LPS_ID);
            Attribut(attributs, "LPS_ID_HOMOLOGATION_DMP", LPS_ID_HOMOLOGATION_DMP);

            // keyInfo carries the DER certificate in base64 so the receiver can check the
            // signature. It is null when no certificate is given.
            string keyInfo = certificat == null ? null : "<X509Data><X509Certificate>" + Convert.ToBase64String(certificat.RawData) + "</X509Certificate></X509Data>";
            // The CPS path takes precedence. Without a factory it falls back to the certificate's
            // key when that key is present.
            if (useCPS && CommonServices.factory != null)
            {
                TLSi_AssertionLibrary.XmlSignature.Envelopper(assertion, id, CommonServices.factory.signData, "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256", keyInfo);
            }
            else if (certificat != null && certificat.HasPrivateKey)
            {
                // The delegate signs the UTF-8 bytes of the string Envelopper passes it, using
                // SHA-256 with PKCS#1 v1.5 padding, and returns the signature in base64.
                RSA cle = certificat.GetRSAPrivateKey();
                TLSi_AssertionLibrary.XmlSignature.Envelopper(assertion, id,
                    s => Convert.ToBase64String(cle.SignData(Encoding.UTF8.GetBytes(s), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)),
                    "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256", keyInfo);
            }
            // When neither branch ran, for example with no CPS factory and a certificate without a
            // private key, the assertion is returned unsigned.
            return assertion;
        }

        private static XmlElement Ajouter(XmlElement parent, string nom, string texte)
        {
            // The element is created in the parent's document with the saml2 prefix. A null texte
            // leaves it empty.
            XmlElement e = parent.OwnerDocument.CreateElement("saml2", nom, saml);
            if (texte != null)
                e.InnerText = texte;
            parent.AppendChild(e);
            return e;
        }

        private static XmlElement Attribut(XmlElement statement, string nom, string valeur)
        {
            XmlElement a = Ajouter(statement, "Attribute", null);
            a.SetAttribute("Name", nom);
            if (valeur != null)
                Ajouter(a, "AttributeValue", valeur);
            return a;
        }
    }
}
