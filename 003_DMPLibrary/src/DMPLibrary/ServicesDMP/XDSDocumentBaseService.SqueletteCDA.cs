/*
 * Builds ebXML registry metadata objects (external identifiers, classifications, slots, extrinsic
 * objects) and assembles HL7 CDA R2 ClinicalDocument XML, plus two hashing helpers. Each public
 * creerDocument…/loadCDADocument method stores the document kind in _butCDA and creates a fresh
 * XmlDocument. It then builds the common header through creerDocumentCommun. Related-document or
 * reference, componentOf and the body are added next, and the root element is attached to the
 * document last. The builders communicate through instance fields (_butCDA, temps_cda,
 * indexReferenceText, the performing physician's names, ancienneInstanceDocumentId), so concurrent
 * builds on one instance share that state.
 */
using DMPLibrary.Tools;
using static DMPLibrary.Tools.CDAReader;
using System;
using DMPLibrary.DocumentRegistry_Service2;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.ServiceModel;
using DMPLibrary.VIHF;
using DMPLibrary.Tools.ihe.exchangeServices;
using System.Xml;
using System.Security.Cryptography.Xml;
using System.Security.Cryptography;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService : BaseService
    {
        #region ------------------------------ Méthodes ------------------------------
        
        #region méthodes de création des classes

        /// <summary>
        /// Copies the four arguments straight into a new ExternalIdentifierType; nulls are stored
        /// as given.
        /// </summary>
        private static ExternalIdentifierType createExternalIdentifier(string id, string identificationScheme, string registryObject, string value)
        {
            ExternalIdentifierType externalIdentifier = new ExternalIdentifierType();
            externalIdentifier.id = id;
            externalIdentifier.identificationScheme = identificationScheme;
            externalIdentifier.registryObject = registryObject;
            externalIdentifier.value = value;
            return externalIdentifier;
        }

        private static ClassificationType createClassification(string classificationScheme, string classifiedObject, string id,
            string table, string code)
        {
            // The code is used as nodeRepresentation, and table plus code are then resolved to a
            // Role that supplies the coding scheme and display name.
            ClassificationType classification = createClassificationScheme(classificationScheme, classifiedObject, id, code);
            // on va chercher le couple code / codeSystem
            Role role = creerRoleDeTableEtCode(table, code);
            // When creerRoleDeTableEtCode finds nothing, the classification is returned with only
            // scheme, object, id and nodeRepresentation, and no Slot or Name.
            if (role == null)
            {
                return classification;
            }
            // sinon on met les infos
            classification.Slot = new SlotType1[] { createSlot("codingScheme", role.codeSystem) };
            // The Slot holds a single codingScheme value taken from role.codeSystem, and the Name
            // is added only when the role carries a display name.
            if (role.displayName != null)
            {
                classification.Name = createInternationalStringType(role.displayName, "FR", "UTF8");
            }
            return classification;
        }

        /// <summary>
        /// Overload for callers that already have their slots; the array is assigned by reference,
        /// and a null name leaves Name unset.
        /// </summary>
        private static ClassificationType createClassification(string classificationScheme, string classifiedObject, string id,
            string nodeRepresentation, SlotType1[] slots, string name = null)
        {
            ClassificationType classification = createClassificationScheme(classificationScheme, classifiedObject, id, nodeRepresentation);
            classification.Slot = slots;
            if (name != null)
            {
                classification.Name = createInternationalStringType(name, "FR", "UTF8");
            }
            return classification;
        }

        /// <summary>
        /// Shared base of both createClassification overloads: it sets classificationScheme,
        /// whereas createClassificationNode sets classificationNode instead.
        /// </summary>
        private static ClassificationType createClassificationScheme(string classificationScheme, string classifiedObject, string id, string nodeRepresentation)
        {
            ClassificationType classification = new ClassificationType();
            classification.classificationScheme = classificationScheme;
            classification.classifiedObject = classifiedObject;
            classification.id = id;
            // A null nodeRepresentation leaves the property at its default rather than assigning
            // null explicitly.
            if (nodeRepresentation != null)
            {
                classification.nodeRepresentation = nodeRepresentation;
            }
            return classification;
        }

        /// <summary>
        /// Ici on concidère que l'on référence un node, on met donc un classificationNode.
        /// </summary>
        /// <param name="classificationNode">réference code mdecin exercice</param>
        /// <param name="classifiedObject"></param>
        /// <param name="id"></param>
        /// <param name="nodeRepresentation">code médecin exercice (code de sa spécialité)</param>
        /// <returns></returns>
        private static ClassificationType createClassificationNode(string classificationNode, string classifiedObject, string id, string nodeRepresentation)
        {
            // Same shape as createClassificationScheme, except the reference goes into
            // classificationNode and classificationScheme stays unset.
            ClassificationType classification = new ClassificationType();
            classification.classificationNode = classificationNode;
            classification.classifiedObject = classifiedObject;
            classification.id = id;
            if (nodeRepresentation != null)
            {
                classification.nodeRepresentation = nodeRepresentation;
            }
            return classification;
        }

        /// <summary>
        /// A null name leaves slot.name unset, while the ValueList is always created even when
        /// values is null or empty.
        /// </summary>
        public static SlotType1 createSlot(string name, string[] values)
        {
            SlotType1 slot = new SlotType1();
            if (name != null)
            {
                slot.name = name;
            }
            slot.ValueList = new ValueListType();
            // The caller's array becomes the slot's value list, so later changes to that array
            // show up in the slot.
            slot.ValueList.Value = values;
            return slot;
        }

        /// <summary>
        /// Wraps one value in a one-element array; a null value gives an array holding a single
        /// null.
        /// </summary>
        public static SlotType1 createSlot(string name, string value)
        {
            string[] values = { value };
            return createSlot(name, values);
        }

        /// <summary>
        /// Produces exactly one LocalizedString, the form used here for every Name and Description.
        /// </summary>
        private static InternationalStringType createInternationalStringType(string value, string lang, string charset)
        {
            InternationalStringType inter = new InternationalStringType();
            inter.LocalizedString = new LocalizedStringType[1];
            inter.LocalizedString[0] = new LocalizedStringType();
            inter.LocalizedString[0].charset = charset;
            inter.LocalizedString[0].lang = lang;
            inter.LocalizedString[0].value = value;
            return inter;
        }

        /// <summary>
        /// Name and description are both wrapped with language "FR" and charset "UTF8", and slots,
        /// classifications and identifiers are attached as given.
        /// </summary>
        private static ExtrinsicObjectType createExtrinsicObject(string id, string mimeType, string objectType, SlotType1[] slots, string name, string description, ClassificationType[] classifications, ExternalIdentifierType[] externalIdentifiers)
        {
            ExtrinsicObjectType extrinsic = new ExtrinsicObjectType();
            extrinsic.id = id;
            extrinsic.mimeType = mimeType;
            extrinsic.objectType = objectType;
            // The status is fixed to Approved whatever the caller passes.
            extrinsic.status = "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved";
            extrinsic.Slot = slots;
            extrinsic.Name = createInternationalStringType(name, "FR", "UTF8");
            extrinsic.Description = createInternationalStringType(description, "FR", "UTF8");
            extrinsic.Classification = classifications;
            extrinsic.ExternalIdentifier = externalIdentifiers;
            return extrinsic;
        }


        #endregion

        /// <summary>
        /// Hashes the whole document, not a single node: it is canonicalised with C14N including
        /// comments and digested with SHA-1, giving 20 bytes.
        /// </summary>
        public static byte[] getHashFromNode(XmlDocument doc)
        {
            // Canonical form makes the digest independent of attribute order and insignificant
            // serialisation differences, but comments are kept, so editing a comment changes the
            // hash.
            XmlDsigC14NWithCommentsTransform xsl = new XmlDsigC14NWithCommentsTransform();
            xsl.LoadInput(doc);
            SHA1 sha = SHA1.Create();
            return xsl.GetDigestedOutput(sha);
        }

        #region Création d'un squelette de CDA

        /// <summary>
        /// Crée et retourne la base d'un ClinicalDocument (un CDA niveau 3) avec header, patient et auteur le tout en fonction des données enregistrés dans AuthentificationUtil.
        /// </summary>
        /// <param name="destinataires"></param>
        /// <returns>ClinicalDocument</returns>
        public XmlElement creerDocumentCommun(XmlDocument document, DateTime dateEnvoi, List<annuaireSante> destinataires = null, bool pourMssante = false,
            List<clUnePersonne> informateurs = null)
        {
            // vérification du médecin responsable
            if (prenom_medecin_effectuant_acte.Length == 0)
            {
                // When the performing physician's first name is empty, both names fall back to the
                // authenticated user, and the last name is overwritten along with it.
                prenom_medecin_effectuant_acte = AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin;
                nom_medecin_effectuant_acte = AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin;
            }

            // généralités pour le CDA ++
            XmlDeclaration xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", "yes");
            // On a fresh XmlDocument DocumentElement is null, and InsertBefore with a null
            // reference appends, so the declaration becomes the first child and the root is added
            // after it by the caller.
            XmlElement root = document.DocumentElement;
            document.InsertBefore(xmldecl, root);
            // The ClinicalDocument element is created but not attached; each caller appends it
            // only after the body is complete.
            XmlElement eltDoc = document.CreateElement("ClinicalDocument", hl7Uri);
            XmlAttribute xsiNS = document.CreateAttribute("xmlns:xsi");
            xsiNS.Value = "http://www.w3.org/2001/XMLSchema-instance";
            eltDoc.Attributes.Append(xsiNS);

            // The format is local time plus the hour part of the UTC offset followed by a literal
            // "00", so 14:05:09 at offset +02:00 ends in "140509+0200".
            temps_cda = dateEnvoi.ToLocalTime().ToString("yyyyMMddHHmmsszz00");

            // Reset to 1 at the start of every document, because the field is shared instance
            // state that would otherwise carry over from the previous build.
            indexReferenceText = 1;
            // Header sections are appended in this fixed sequence (header, patient, informants,
            // author, custodian, recipients, authenticator), and the element order in the output
            // follows the call order.
            creerEntete(document, eltDoc, pourMssante);
            creerPatient(document, eltDoc);

            // Informants and recipients are optional: a null list skips the section, and an empty
            // list adds nothing.
            if (informateurs != null)
                creerInformateurs(document, eltDoc, informateurs);

            creerAuteur(document, eltDoc);
            creerCustodian(document, eltDoc);
            if (destinataires != null)
            {
                creerInformationRecipient(document, eltDoc, destinataires);
            }

            string professionMedicale = "";

            // "DR" is passed only when the user is a physician and the profession code is "10";
            // otherwise an empty string is passed.
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin && AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                professionMedicale = "DR";

            creerAuthenticator(document, eltDoc, professionMedicale);

            return eltDoc;
        }

        private void creerInformateurs(XmlDocument document, XmlElement eltDoc, List<clUnePersonne> informateurs)
        {
            // Emits one informant/relatedEntity (classCode CON) per person, in list order.
            for (int i = 0; i < informateurs.Count; ++i)
            {
                XmlElement xmlInformant = document.CreateElement("informant", hl7Uri);
                XmlElement xmlRE = document.CreateElement("relatedEntity", hl7Uri);

                XmlAttribute classCode = document.CreateAttribute("classCode");
                classCode.Value = "CON";
                xmlRE.Attributes.Append(classCode);

                // The idOrganisation value is used as the code, and its display name is "Mère"
                // only for "MTH"; every other value, including null, is labelled "Père".
                creerCodeElement(document, xmlRE, informateurs[i].idOrganisation, informateurs[i].idOrganisation == "MTH" ? "Mère" : "Père",
                    "2.16.840.1.113883.5.111", "", "code");
                creerPersonneDansEntity(document, xmlRE, informateurs[i], "relatedPerson");
                xmlInformant.AppendChild(xmlRE);
                eltDoc.AppendChild(xmlInformant);
            }
        }

        /// <summary>
        /// Crée un squelette de CDA R2, complète le header, le patient et l'auteur, puis injège le document dans le squelette
        /// </summary>
        /// <param name="trod"></param>
        /// <param name="destinataires"></param>
        /// <returns></returns>
        public XmlDocument creerDocumentTROD(List<clTROD> trod, DateTime dateEnvoi, List<annuaireSante> destinataires = null)
        {
            XmlDocument doc = new XmlDocument();

            // The document kind is stored in the shared field before any builder runs.
            _butCDA = butCDA.pourTROD;
            XmlElement eltDoc = creerDocumentCommun(doc, dateEnvoi, destinataires);
            creerParticipant(doc, eltDoc);

            // s'il y a un document referencé c'est que le document racine est en remplacement d'une instance de document sinon c'est
            // un document seul (upsert)
            if (ancienneInstanceDocumentId.Length > 0)
            {
                // A non-empty previous instance id means this document replaces an earlier one, so
                // a related-document section is written instead of the reference document.
                creerRelatedDocument(doc, eltDoc);
            }
            else
            {
                // The same physician test as in creerDocumentCommun decides the qualifier passed
                // to the reference document.
                string professionMedicale = "";
                if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin && AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                    professionMedicale = "DR";

                creerReferenceDocument(doc, eltDoc, professionMedicale);
            }

            creerComponentOf(doc, eltDoc);
            ajoutDocumentTROD(doc, eltDoc, trod);
            // Appending the root last places it after the XML declaration inserted earlier.
            doc.AppendChild(eltDoc);
            return doc;
        }

        /// <summary>
        /// Crée un squelette de CDA R2, complète le header, le patient et l'auteur, puis injège le document dans le squelette
        /// </summary>
        /// <param name="synthese"></param>
        /// <param name="destinataires"></param>
        /// <returns></returns>
        public XmlDocument creerDocumentIPS(clPathologies synthese, DateTime dateEnvoi, List<annuaireSante> destinataires = null)
        {
            XmlDocument doc = new XmlDocument();

            // Same flow as creerDocumentTROD; only the document kind and the body builder differ.
            _butCDA = butCDA.pourIPS;
            XmlElement eltDoc = creerDocumentCommun(doc, dateEnvoi, destinataires);
            creerParticipant(doc, eltDoc);

            // s'il y a un document referencé c'est que le document racine est en remplacement d'une instance de document sinon c'est
            // un document seul (upsert)
            if (ancienneInstanceDocumentId.Length > 0)
            {
                creerRelatedDocument(doc, eltDoc);
            }
            else
            {
                string professionMedicale = "";
                if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin && AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                    professionMedicale ="DR";

                creerReferenceDocument(doc, eltDoc, professionMedicale);
            }

            creerComponentOf(doc, eltDoc);
            ajoutDocumentIPS(doc, eltDoc, synthese);
            doc.AppendChild(eltDoc);
            return doc;
        }

        /// <summary>
        /// Crée un squelette de CDA R2, complète le header, le patient et l'auteur, puis injège le document dans le squelette
        /// </summary>
        /// <param name="synthese"></param>
        /// <param name="destinataires"></param>
        /// <returns></returns>
        public XmlDocument creerDocumentSynthese(clPathologies synthese, DateTime dateEnvoi, List<annuaireSante> destinataires = null)
        {
            XmlDocument doc = new XmlDocument();

            // Same flow again, with the synthesis kind and body.
            _butCDA = butCDA.pourSynthese;
            XmlElement eltDoc = creerDocumentCommun(doc, dateEnvoi, destinataires);
            creerParticipant(doc, eltDoc);

            // s'il y a un document referencé c'est que le document racine est en remplacement d'une instance de document sinon c'est
            // un document seul (upsert)
            if (ancienneInstanceDocumentId.Length > 0)
            {
                creerRelatedDocument(doc, eltDoc);
            }
            else
            {
                string professionMedicale = "";
                if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin && AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                    professionMedicale = "DR";

                creerReferenceDocument(doc, eltDoc, professionMedicale);
            }

            creerComponentOf(doc, eltDoc);
            ajoutDocumentSynthese(doc, eltDoc, synthese);
            doc.AppendChild(eltDoc);
            return doc;
        }

        /// <summary>
        /// Crée un squelette de CDA R2, complète le header, le patient et l'auteur, puis injège le document dans le squelette
        /// </summary>
        /// <param name="path"></param>
        /// <param name="destinataires"></param>
        /// <returns></returns>
        public XmlDocument loadCDADocument(string path, DateTime dateEnvoi, List<annuaireSante> destinataires = null, bool pourMssante = false)
        {
            XmlDocument doc = new XmlDocument();

            // Unlike the structured builders, this path adds no participant, and it is the only
            // one that forwards pourMssante to the header.
            _butCDA = butCDA.standard;
            XmlElement eltDoc = creerDocumentCommun(doc, dateEnvoi, destinataires, pourMssante);

            string professionMedicale = "";
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin && AuthentificationUtil.AuthentificationUtil_instance.profession == "10")
                professionMedicale = "DR";
            // Here the reference document is always written, before the replacement check.
            creerReferenceDocument(doc, eltDoc, professionMedicale);
            // A related-document section is added on top of the reference when a previous instance
            // id is set, whereas the other builders choose one or the other.
            if (ancienneInstanceDocumentId.Length > 0)
            {
                creerRelatedDocument(doc, eltDoc);
            }

            creerComponentOf(doc, eltDoc);
            ajoutDocumentNonStructure(doc, eltDoc, path);
            doc.AppendChild(eltDoc);
            // When traced, each call writes the built document to "testDoc.xml" in the current
            // working directory, overwriting the previous file; a failure to write throws before
            // the document is returned.
            if (DMPLibrary.SoapService.SoapServiceBase.traces)
                doc.Save("testDoc.xml");
            return doc;
        }

        /// <summary>
        /// Derives a deterministic Guid: the same input and the same Encoding.Default always give
        /// the same value.
        /// </summary>
        public static Guid GuidFromString(string input)
        {
            using (MD5 provider = MD5.Create())
            {
                // MD5 yields exactly 16 bytes, the length the Guid byte constructor needs.
                // Encoding.Default varies by platform, so identical text can map to different
                // Guids on differently configured systems, and a null input throws from GetBytes.
                return new Guid(provider.ComputeHash(Encoding.Default.GetBytes(input)));
            }
        }

        #endregion
        #endregion
    }
}
