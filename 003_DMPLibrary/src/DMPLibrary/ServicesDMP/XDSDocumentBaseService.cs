/*
 * Builds the ebXML SubmitObjectsRequest for the DMP registry in one of three forms: a new document
 * with its signature, a metadata update of an existing entry, or a change of availability status.
 * initialiserVariablesXDS must run first, because it fills authorPerson, legalAuthenticator and
 * the four OIDs that the builders read later. createXDSb picks a branch from the change kind and
 * the update flag, sizes the object list, and fills it with the package from creerRegistryPackage
 * plus entries from creerDocument, creerSignature and createAssociation. Each of those uses
 * creerBaseSlots for the author metadata. The static helpers map status changes to registry status
 * strings and file extensions to MIME types and format codes, and traiterErreurs reduces a
 * registry response to one error code.
 */
using DMPLibrary.VIHF;
using System;
using DMPLibrary.DocumentRegistry_Service2;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using LordeRia;

namespace DMPLibrary.ServicesDMP
{
    public partial class XDSDocumentBaseService : BaseService
    {
        /// <summary>
        /// Caret-separated author identity set by initialiserVariablesXDS and reused as the
        /// signature's legalAuthenticator and in every author classification.
        /// </summary>
        public string authorPerson;//Repris de l'AssertionDMP
        public string legalAuthenticator;//Repris de l'AssertionDMP
        /// <summary>
        /// Becomes the document's XDSDocumentEntry.uniqueId in creerDocument.
        /// </summary>
        public string documentCDA_OID;//Repris du OID de l'assertion
        /// <summary>
        /// Becomes XDSSubmissionSet.uniqueId in creerRegistryPackage.
        /// </summary>
        public string submissionSet_OID;//Repris du OID de l'assertion
        /// <summary>
        /// Becomes the signature entry's XDSDocumentEntry.uniqueId in creerSignature.
        /// </summary>
        public string signature_OID;//Repris du OID de l'assertion
        /// <summary>
        /// Becomes XDSSubmissionSet.sourceId; both OID branches set it to lps_oid.
        /// </summary>
        public string source_OID;//Repris du OID de l'assertion
        public string temps_cda;//Pour calcul des durées de création du fichier CDA, lors des tests
        public int indexReferenceText;
        public enum butCDA { butNONE, butCreerDocumentMedical, butModifierCreerDocumentMedical, butReAsseoirDocumentMedical, butEffacerDocumentMedical, butUnMasquerPSDocumentMedical, butMasquerPSDocumentMedical, butUnMasquerPatientDocumentMedical, butMasquerPatientDocumentMedical, butMasquerAUtilisateurDocumentMedical, butAutoriserUtilisateurDocumentMedical, butObsolederDocumentMedical, butRecupererDocumentMedical, butRechercherDocumentMedical, butVoirMetadonneesDocumentMedical, standard, pourSynthese, pourIPS, pourCSE, pourMDE, pourVaccin, pourTROD };
        /// <summary>
        /// Kind of change createXDSb submits: Change_Rien sends a document or a metadata update,
        /// and the other values send an availability-status update.
        /// </summary>
        public enum eChangeAttribut { Change_Rien, Change_Archiver, Change_Desarchiver, Change_Supprimer, Change_Obsolete };
        public butCDA _butCDA = butCDA.butNONE;

        public string _typeDoc = "Document médical";
        /// <summary>
        /// creerDocument can also assign this field, copying codeTypeDocument into it when neither
        /// this field nor the file extension gives a format, so the value can change across calls.
        /// </summary>
        public string xdsTypeDocumentForce = "";//Format XDS imposé (ex : urn:asip:ci-sis:vsm:2012), sinon déduit de l'extension du fichier

        /// <summary>
        /// Describes an already registered document. Its hash and a size above zero add hash slots,
        /// update reads its date, status and version, and status changes read uuid, lid and status
        /// from it.
        /// </summary>
        public tDocumentInfos infosDocument = null;
        public List<tDocumentInfos> l_infosDocument = null;


        /// <summary>
        /// Initialise les variables pour le CDA
        /// </summary>
        public void initialiserVariablesXDS(bool useCPS)
        {
            // Example: id type "8", id "X", name "Nom", first name "Prenom" gives
            // "8X^Nom^Prenom^^^^^^&" + oidGestionDePersonnes + "&ISO^D^^^IDNPS", with the empty
            // caret fields kept as positional placeholders.
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
                this.authorPerson = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National + "^" + AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin + "^" + AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin + "^^^^^^&" + BaseService.oidGestionDePersonnes + "&ISO^D^^^IDNPS";
            else
                this.authorPerson = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National + "^" + AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin + "^" + AuthentificationUtil.AuthentificationUtil_instance.prenom_Usuel_medecin + "^^^^^^&" + BaseService.oidGestionDePersonnes + "&ISO^D^^^IDNPS";
            // A doctor signs as the author. For anyone else the legal authenticator is the care
            // structure, marked with the U type and EI in place of D and IDNPS.
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
                this.legalAuthenticator = this.authorPerson;
            else
                this.legalAuthenticator = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National + "^" + AuthentificationUtil.AuthentificationUtil_instance.nomStructure + "^(structure de soins)^^^^^^&" + BaseService.oidGestionDePersonnes + "&ISO^U^^^EI";

            // Replacement path: an old instance id is set and documentOid contains "..". The new
            // OIDs are then derived from the old id plus a time stamp instead of from documentOid
            // and instanceDocumentId.
            if (this.ancienneInstanceDocumentId.Length > 0 && this.documentOid.Contains(".."))
            {
                // The stamp holds only day, month, hour, minute and second, for example
                // "0503141207". Two calls in the same second therefore yield identical OIDs.
                string dateOID = DateTime.Now.ToString("ddMMHHmmss");
                documentCDA_OID = ancienneInstanceDocumentId + ".4." + dateOID;
                submissionSet_OID = lps_oid + ".1." + dateOID;
                signature_OID = ancienneInstanceDocumentId + ".3";
                source_OID = lps_oid;
            }
            else
            {
                // Example: lps_oid "1.2.3", documentOid "10" and instanceDocumentId "7" give
                // document "1.2.3.10.7.1", submission set "1.2.3.10.7.3" and signature
                // "1.2.3.10.7.4".
                documentCDA_OID = lps_oid + "." + this.documentOid + "." + this.instanceDocumentId + ".1";
                submissionSet_OID = lps_oid + "." + this.documentOid + "." + this.instanceDocumentId + ".3";
                signature_OID = lps_oid + "." + this.documentOid + "." + this.instanceDocumentId + ".4";
                source_OID = lps_oid;
            }

            // Trace output only; none of the values written here are stored.
            Console.Write("\nCreation du document");
            Console.Write("\nDocument OID : " + documentCDA_OID);
            Console.Write("\nLot OID : " + submissionSet_OID);
            Console.Write("\nSignature OID : " + signature_OID);
            Console.Write("\nNIR du Patient : " + NIR_Assure);
            Console.Write("\nTitre du document : " + titreDocument);
            Console.WriteLine("");
        }

        /// <summary>
        /// Traiter les erreurs
        /// </summary>
        /// <param name="response"></param>
        /// <returns></returns>
        public tErreursDMP traiterErreurs(RegistryResponseType response)
        {
            Console.WriteLine("Statut de la reponse: " + response.status);
            tErreursDMP erreurDMP = new tErreursDMP();

            // Starts as success, so a response without an error list comes back as "DMPOk" with an
            // empty label.
            erreurDMP.CodeErreur = "DMPOk";
            erreurDMP.LibelleErreur = "";

            if (response.RegistryErrorList == null)
                return erreurDMP;

            // Every error is logged, but each pass overwrites erreurDMP, so the caller only
            // receives the code and context of the last error in the list.
            for (int i = 0; i < response.RegistryErrorList.RegistryError.Length; i++)
            {
                Console.WriteLine("Probleme:");
                Console.WriteLine("Value: " + response.RegistryErrorList.RegistryError[i].Value);
                Console.WriteLine("Code: " + response.RegistryErrorList.RegistryError[i].errorCode);
                Console.WriteLine("location: " + response.RegistryErrorList.RegistryError[i].location);
                Console.WriteLine("severity: " + response.RegistryErrorList.RegistryError[i].severity);
                Console.WriteLine("codeContext: " + response.RegistryErrorList.RegistryError[i].codeContext);
                Console.WriteLine();

                erreurDMP.CodeErreur = response.RegistryErrorList.RegistryError[i].errorCode;
                erreurDMP.LibelleErreur = response.RegistryErrorList.RegistryError[i].codeContext;
                // An error entry whose code is empty is still reported as a failure under the
                // generic code "DMP_ERROR".
                if (erreurDMP.CodeErreur.Length == 0)
                    erreurDMP.CodeErreur = "DMP_ERROR";
            }

            return erreurDMP;
        }


        /// <summary>
        /// Crée les slots de base pour le CDA, Professionnel RPPS
        /// </summary>
        /// <returns></returns>
        private SlotType1[] creerBaseSlots(string Identifiant_Structure)
        {
            // Returns the three author slots in a fixed order: person, specialty, institution.
            // This array is attached to the author classification of the document, the signature
            // and the submission set.
            SlotType1 authorPersonSlot = createSlot("authorPerson", authorPerson);

            //Pour les médecins ajouter le roleCode : authorSpecialty
            SlotType1 authorSpecialtySlot;
            // For a doctor the specialty code comes from the RPPS profession and skill. Everyone
            // else gets the secretariat entry of the same value set.
            if (AuthentificationUtil.AuthentificationUtil_instance.estMedecin)
            {
                // Tries the most specific key first. Profession "P" and skill "S" look up
                // "G15_P/S", and only if that lookup returns null do they fall back to "G15_P".
                DMPLibrary.VIHF.Role codeRoleEtTable = BaseService.creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession + "/" + AuthentificationUtil.AuthentificationUtil_instance.savoirFaireRPPS);
                if (codeRoleEtTable == null)
                    codeRoleEtTable = BaseService.creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "G15_" + AuthentificationUtil.AuthentificationUtil_instance.profession);
                // Slot value is code^displayName^codeSystem taken from the value-set entry.
                authorSpecialtySlot = createSlot("authorSpecialty", codeRoleEtTable.code + "^" + codeRoleEtTable.displayName + "^" + codeRoleEtTable.codeSystem);
            }
            else
            {
                DMPLibrary.VIHF.Role codeRoleEtTable = BaseService.creerRoleDeTableEtCode("JDV_J56-AuthorSpecialty-DMP.xml", "SECRETARIAT_MEDICAL");
                authorSpecialtySlot = createSlot("authorSpecialty", codeRoleEtTable.code + "^" + codeRoleEtTable.displayName + "^" + codeRoleEtTable.codeSystem);
            }

            // The institution slot joins the structure name, the organisation OID with ISO and
            // IDNST, and the structure identifier passed by the caller.
            SlotType1 authorInstitution = createSlot("authorInstitution", AuthentificationUtil.AuthentificationUtil_instance.nomStructure + "^^^^^&" + oidOrganisation + "&ISO^IDNST^^^" + Identifiant_Structure);

            return new SlotType1[] { authorPersonSlot, authorSpecialtySlot, authorInstitution };
        }

        /// <summary>
        /// Crée le ExtrinsicObjectType de la signature
        /// </summary>
        /// <param name="nom_signature"></param>
        /// <returns></returns>
        private ExtrinsicObjectType creerSignature(string nom_signature, string Identifiant_Structure, DateTime dateEnvoi, bool update)
        {
            // Six mandatory slots. decal shifts them right when the optional hash, size and URI
            // slots occupy indexes 1 to 3.
            int nbSlots = 6;
            int decal = 0;
            string date = dateEnvoi.ToString("yyyyMMddHHmmss");

            bool bInfoHashFournie = false;
            // Hash slots are also emitted outside update mode, whenever the caller supplied a
            // non-null hash and a positive size.
            if (infosDocument != null && infosDocument.hash != null && infosDocument.size > 0)
                bInfoHashFournie = true;

            // Example: update with a URI gives nbSlots 9 and decal 3, so languageCode lands at
            // index 4 and sourcePatientId at index 8. Without a URI it gives 8 slots and decal 2.
            if (update | bInfoHashFournie)
            {
                nbSlots += 2;
                decal = 2;
                if (infosDocument.URI.Length > 0)
                {
                    nbSlots++;
                    decal = 3;
                }
            }

            SlotType1[] slots = new SlotType1[nbSlots];

            slots[0] = createSlot("creationTime", date);
            if (update | bInfoHashFournie)
            {
                
                string hashDocumentSignature = "6CC2A95B261E11A0492F2BE97BEF118CB504D65A";
                // The hash slot here is a fixed literal, while size and URI are read from
                // infosDocument.
                slots[1] = createSlot("hash", hashDocumentSignature);
                slots[2] = createSlot("size", System.Convert.ToString(infosDocument.size));
                if (infosDocument.URI.Length > 0)
                    slots[3] = createSlot("URI", infosDocument.URI);
            }

            // The signature entry carries the language code "art", unlike the "fr-FR" of the
            // document entry.
            slots[1 + decal] = createSlot("languageCode", "art");
            slots[2 + decal] = createSlot("legalAuthenticator", authorPerson);
            slots[3 + decal] = createSlot("serviceStartTime", date);
            slots[4 + decal] = createSlot("serviceStopTime", date);
            slots[5 + decal] = createSlot("sourcePatientId", getPatientXDSId(true));

            // Uses the structure identifier from AuthentificationUtil, not the
            // Identifiant_Structure parameter.
            SlotType1[] slotsGenerique = creerBaseSlots(AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure);

            // The signature is always flagged with both of these confidentiality codes, whatever
            // the document's own visibility is.
            string[] confidentialityCode = new string[] { "INVISIBLE_PATIENT", "MASQUE_PS" };


            // Eight fixed classifications plus the two codes, 10 in all: author, class, "N", the
            // two codes at 3 and 4, then event code, format, facility, practice setting and type
            // at 5 to 9.
            ClassificationType[] classifications = new ClassificationType[8+ confidentialityCode.Length];
            classifications[0] = createClassification("urn:uuid:93606bcf-9494-43ec-9b4e-a7748d1a838d", nom_signature, "cla66", "", slotsGenerique);
            classifications[1] = createClassification("urn:uuid:41a5887f-8865-4c09-adf7-e362475b143a", nom_signature, "cla67", "urn:oid:1.3.6.1.4.1.19376.1.2.1.1.1", new SlotType1[] { createSlot("codingScheme", "URN") }, "Digital Signature");//classCode 6.1 Source classCode digitalCertifiedSignature
            classifications[2] = createClassification("urn:uuid:f4f85eac-e6cb-4883-b524-f2705394840f", nom_signature, "cla68", "JDV_J58-ConfidentialityCode-DMP.xml", "N");
            for (int i = 0; i < confidentialityCode.Length; i++)
                classifications[3 + i] = createClassification("urn:uuid:f4f85eac-e6cb-4883-b524-f2705394840f", nom_signature, "cla" + System.Convert.ToString(16 + i), "JDV_J58-ConfidentialityCode-DMP.xml", confidentialityCode[i]);
            classifications[3 + confidentialityCode.Length] = createClassification("urn:uuid:2c6b8cb7-8b2a-4051-b291-b1ae6a575ef4", nom_signature, "cla69", "1.2.840.10065.1.12.1.14", new SlotType1[] { createSlot("codingScheme", "1.2.840.10065.1.12") }, titreDocument);//Code SCP
            classifications[3 + confidentialityCode.Length + 1] = createClassification("urn:uuid:a09d5840-386c-46f2-b5ad-9c3699a4309d", nom_signature, "cla70", "http://www.w3.org/2000/09/xmldsig#", new SlotType1[] { createSlot("codingScheme", "URN") }, "Default Signature Style");
            classifications[3 + confidentialityCode.Length + 2] = createClassification("urn:uuid:f33fb8ac-18af-42cc-ae0e-ed0b0bdb91e1", nom_signature, "cla71", "JDV_J61-HealthcareFacilityTypeCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.secteurActiviteRPPS);
            classifications[3 + confidentialityCode.Length + 3] = createClassification("urn:uuid:cccf5598-8b07-4b77-a05e-ae952c785ead", nom_signature, "cla72", "JDV_J62-PracticeSettingCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.industryClassCode);
            classifications[3 + confidentialityCode.Length + 4] = createClassification("urn:uuid:f0306f51-975f-434e-a61c-c59651d33983", nom_signature, "cla73", "E1762", new SlotType1[] { createSlot("codingScheme", "ASTM") }, "Full Document");

            // Links the signature entry to the patient and gives it signature_OID as its unique
            // id.
            ExternalIdentifierType[] externalIdentifiers = new ExternalIdentifierType[] {
                    createExternalIdentifier("ei27","urn:uuid:58a6f841-87b3-4a3e-92fd-a8ffeff98427", nom_signature, getPatientXDSId(true), "XDSDocumentEntry.patientId"),
                    createExternalIdentifier("ei28","urn:uuid:2e82c1f6-a085-4c72-9da3-8640a32e42ab", nom_signature, signature_OID, "XDSDocumentEntry.uniqueId")
                };

            // The signature is registered as a text/xml entry of the same object type as the
            // document, with the document's title and comment.
            return createExtrinsicObject(nom_signature, "text/xml", "urn:uuid:7edca82f-054d-47f2-a032-9b2a5b5186c1", slots, titreDocument, commentaireDocument, classifications, externalIdentifiers);
        }

        /// <summary>
        /// Crée le ExtrinsicObjectType du document
        /// </summary>
        /// <param name="nom_doc"></param>
        /// <returns></returns>
        private ExtrinsicObjectType creerDocument(string nom_doc, string Identifiant_Structure, DateTime dateEnvoi, bool update)
        {
            // An update keeps the original creation date, which is then also used for the service
            // start and stop times.
            string date = dateEnvoi.ToString("yyyyMMddHHmmss");
            if (update)
                date = infosDocument.dateCreation.ToString("yyyyMMddHHmmss");

            string codeGenreCivil = "L";//Genre non précisé

            // Seven mandatory slots. The optional block after creationTime is hash and size, then
            // URI and repositoryUniqueId when present.
            int nbSlots = 7;
            int decal = 0;

            bool bInfoHashFournie = false;
            if (infosDocument != null && infosDocument.hash != null && infosDocument.size > 0)
                bInfoHashFournie = true;

            // Example: update with a URI and a repository id gives nbSlots 11 and decal 4. URI
            // sits at 3, repositoryUniqueId at 4 and languageCode at 5. Without a URI,
            // repositoryUniqueId falls to 3.
            if (update | bInfoHashFournie)
            {
                nbSlots += 2;
                decal = 2;
                if (infosDocument.URI.Length > 0)
                {
                    nbSlots++;
                    decal++;
                }
                if(infosDocument.repositoryId!=null && infosDocument.repositoryId.Length>0)
                {
                    nbSlots++;
                    decal++;
                }

            }
            SlotType1[] slots = new SlotType1[nbSlots];
            slots[0] = createSlot("creationTime", date);
            if (update | bInfoHashFournie)
            {
                slots[1] = createSlot("hash", infosDocument.hash);
                slots[2] = createSlot("size", System.Convert.ToString(infosDocument.size));
                if (infosDocument.URI.Length > 0)
                    slots[3] = createSlot("URI", infosDocument.URI);
                if(infosDocument.repositoryId!=null && infosDocument.repositoryId.Length>0)
                    slots[decal] = createSlot("repositoryUniqueId", infosDocument.repositoryId);
            }

            slots[1 + decal] = createSlot("languageCode", "fr-FR");

            slots[2 + decal] = createSlot("legalAuthenticator", legalAuthenticator);

            slots[3 + decal] = createSlot("serviceStartTime", date);
            slots[4 + decal] = createSlot("serviceStopTime", date);

            // Patient identifier local to the software: instance, ".2.", the patient id, then the
            // software OID with ISO and PI.
            string sourcePatientId = instanceLogiciel + ".2." + patient_id + "^^^&" + lps_oid + "&ISO^PI";
            // In update mode sourcePatientId is set to a fixed literal instead of the value
            // computed above.
            if (update)
                sourcePatientId = "0456789999^^^&1.2.250.1.999.1.1.7898.2&ISO^PI";
            slots[5 + decal] = createSlot("sourcePatientId", sourcePatientId);

            // Despite its name, this variable holds the patient name in PID-5 form: family name,
            // first name twice, then the gender code "L".
            string MedecinDepositaire = nom_Famille + "^" + prenom_Beneficiaire + "^" + prenom_Beneficiaire + "^^^^" + codeGenreCivil;
            // PID-7 keeps the first eight characters of date_Naissance, so that field must hold at
            // least eight characters or Substring throws.
            slots[6 + decal] = createSlot("sourcePatientInfo", new string[] { "PID-5|" + MedecinDepositaire, "PID-7|" + date_Naissance.Substring(0, 8), "PID-8|" + sexePatient });

            SlotType1[] slotsGenerique = creerBaseSlots(Identifiant_Structure);

            //Toutes les classes de documents
            ClassificationType[] classifications = new ClassificationType[8 + visibiliteDocument.Length];
            classifications[0] = createClassification("urn:uuid:93606bcf-9494-43ec-9b4e-a7748d1a838d", nom_doc, "cla58", "", slotsGenerique);
            classifications[1] = createClassification("urn:uuid:41a5887f-8865-4c09-adf7-e362475b143a", nom_doc, "cla59", "JDV_J57-ClassCode-DMP.xml", classeDocument);
            classifications[2] = createClassification("urn:uuid:f4f85eac-e6cb-4883-b524-f2705394840f", nom_doc, "cla60", "JDV_J58-ConfidentialityCode-DMP.xml", "N");
            // decal is reused here as a count of visibility codes. Example: two codes sit at
            // indexes 3 and 4, the event code at 5, the format at 6 and the type code at 9.
            decal = 0;
            for (int i = 0; i < visibiliteDocument.Length; i++)
            {
                classifications[3 + i] = createClassification("urn:uuid:f4f85eac-e6cb-4883-b524-f2705394840f", nom_doc, "cla" + System.Convert.ToString(16 + i), "JDV_J58-ConfidentialityCode-DMP.xml", visibiliteDocument[i]);
                decal++;
            }
            // Event code: the two forced formats get a fixed code, otherwise the CIM-10 code is
            // used if present. With neither, decal is lowered so the next four entries move down
            // one index and no event code is written.
            if (xdsTypeDocumentForce == "urn:asip:ci-sis:vsm:2012")
                classifications[3 + decal] = createClassification("urn:uuid:2c6b8cb7-8b2a-4051-b291-b1ae6a575ef4", nom_doc, "cla68", "34117-2", new SlotType1[] { createSlot("codingScheme", "2.16.840.1.113883.6.1") }, "Historique et clinique");
            else if (xdsTypeDocumentForce == "urn:asip:ci-sis:vac:2019")
                classifications[3 + decal] = createClassification("urn:uuid:2c6b8cb7-8b2a-4051-b291-b1ae6a575ef4", nom_doc, "cla68", "87273-9", new SlotType1[] { createSlot("codingScheme", "2.16.840.1.113883.6.1") }, "Note de vaccination");
            else if (codeMaladieCIM10.Length == 0)
                decal--;
            else
                classifications[3 + decal] = createClassification("urn:uuid:2c6b8cb7-8b2a-4051-b291-b1ae6a575ef4", nom_doc, "cla68", codeMaladieCIM10, new SlotType1[] { createSlot("codingScheme", "2.16.840.1.113883.6.3") }, libelleMaladieCIM10);

            //------- Toutes les classes de documents

            string uriReferenceTechniqueDocument = "";
            // Format comes from the forced value, then the file extension, then codeTypeDocument.
            // A ".PDF" file matches case-insensitively and gives urn:ihe:iti:xds-sd:pdf:2008.
            if (xdsTypeDocumentForce.Length > 0)
                uriReferenceTechniqueDocument = xdsTypeDocumentForce;
            else
                uriReferenceTechniqueDocument = getXDSTypeFromExtension(Path.GetExtension(documentPath));
            if (uriReferenceTechniqueDocument.Length == 0)
            {
                // This side effect persists on the instance, so later calls see the format as
                // forced.
                xdsTypeDocumentForce = codeTypeDocument;
                uriReferenceTechniqueDocument = codeTypeDocument;
            }
            // Reached only when the extension is unknown and codeTypeDocument is empty as well.
            if (uriReferenceTechniqueDocument.Length == 0)
                throw new Exception("Type de document invalide : " + Path.GetExtension(documentPath) + "\nLes types acceptés sont : pdf, rtf, txt, jpg et tiff");

            classifications[3 + decal + 1] = createClassification("urn:uuid:a09d5840-386c-46f2-b5ad-9c3699a4309d", nom_doc, "cla61", "JDV_J60-FormatCode-DMP.xml", uriReferenceTechniqueDocument);
            classifications[3 + decal + 2] = createClassification("urn:uuid:f33fb8ac-18af-42cc-ae0e-ed0b0bdb91e1", nom_doc, "cla63", "JDV_J61-HealthcareFacilityTypeCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.secteurActiviteRPPS);
            classifications[3 + decal + 3] = createClassification("urn:uuid:cccf5598-8b07-4b77-a05e-ae952c785ead", nom_doc, "cla64", "JDV_J62-PracticeSettingCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.industryClassCode);
            classifications[3 + decal + 4] = createClassification("urn:uuid:f0306f51-975f-434e-a61c-c59651d33983", nom_doc, "cla65", "JDV_J66-TypeCode-DMP.xml", codeTypeDocument);

            ExternalIdentifierType[] externalIdentifiers;
            // Update mode gives the external identifiers urn:uuid ids instead of the symbolic
            // "ei25" and "ei26" ids. Both forms point to the same patient and to documentCDA_OID.
            if (update)
            {
                externalIdentifiers = new ExternalIdentifierType[] {
                    createExternalIdentifier("urn:uuid:a7dba492-0d12-45ed-a9aa-6d95fa8ca42e","urn:uuid:58a6f841-87b3-4a3e-92fd-a8ffeff98427", nom_doc, getPatientXDSId(true), "XDSDocumentEntry.patientId"),
                    createExternalIdentifier("urn:uuid:12c95b1b-8263-46da-931a-caf3b5f1923c","urn:uuid:2e82c1f6-a085-4c72-9da3-8640a32e42ab", nom_doc, documentCDA_OID, "XDSDocumentEntry.uniqueId")
                };
            }
            else
            {
                externalIdentifiers = new ExternalIdentifierType[] {
                    createExternalIdentifier("ei25","urn:uuid:58a6f841-87b3-4a3e-92fd-a8ffeff98427", nom_doc, getPatientXDSId(true), "XDSDocumentEntry.patientId"),
                    createExternalIdentifier("ei26","urn:uuid:2e82c1f6-a085-4c72-9da3-8640a32e42ab", nom_doc, documentCDA_OID, "XDSDocumentEntry.uniqueId")
                };
            }

            ExtrinsicObjectType ExtrinsicObjectTypeCDA = createExtrinsicObject(nom_doc,
                                                               "text/xml",
                                                               "urn:uuid:7edca82f-054d-47f2-a032-9b2a5b5186c1",
                                                               slots,
                                                               titreDocument,
                                                               commentaireDocument,
                                                               classifications,
                                                               externalIdentifiers);
            // Keeps the registry status of the existing entry so that an update does not reset it.
            if (update)
                ExtrinsicObjectTypeCDA.status = infosDocument.status;

            return ExtrinsicObjectTypeCDA;
        }


        /// <summary>
        /// Crée le RegistryPackage
        /// </summary>
        /// <param name="nomLot"></param>
        /// <returns></returns>
        private RegistryPackageType creerRegistryPackage(string nomLot, DateTime dateEnvoi)
        {
            // createXDSb passes dateEnvoi plus one second here, the same time it gives the
            // signature.
            string date = dateEnvoi.ToString("yyyyMMddHHmmss");

            SlotType1 submissionTimeSlot = new SlotType1
            {
                name = "submissionTime",
                ValueList = new ValueListType() { Value = new string[] { date } }
            };

            RegistryPackageType RegistryPackageType = new RegistryPackageType
            {
                id = nomLot,
                Name = createInternationalStringType("Compte rendu", "FR", "UTF8"),
                Description = createInternationalStringType("Compte rendu de test", "FR", "UTF8"),
                Slot = new SlotType1[] { submissionTimeSlot }
            };

            SlotType1[] slotsGenerique = creerBaseSlots(AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure);

            // Author classification of the submission set, carrying the same three author slots as
            // the document.
            ClassificationType auteurLot = createClassificationScheme("urn:uuid:a7058bb9-b4e4-4307-ba5b-e3f0ab85e12d", nomLot, "cla55", "");
            auteurLot.Slot = slotsGenerique;

            // Content type of the submission set, taken from the activity type of the signed-in
            // user.
            ClassificationType contentTypeCodeClassification = createClassification("urn:uuid:aa543740-bdda-424e-8c96-df4873be8500", nomLot, "cla56", "JDV_J59-ContentTypeCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.typeActivite);

            ClassificationType noeudLot = createClassificationNode("urn:uuid:a54d6aa5-d40d-43f9-88c5-b4633d873bdd", nomLot, "cla57", null);

            RegistryPackageType.Classification = new ClassificationType[] { auteurLot, contentTypeCodeClassification, noeudLot };

            // The set's patient id, its source (source_OID) and its unique id (submissionSet_OID)
            // are set by initialiserVariablesXDS.
            RegistryPackageType.ExternalIdentifier = new ExternalIdentifierType[] {
                    createExternalIdentifier("ei22","urn:uuid:6b5aea1a-874d-4603-a4bc-96a0a7b38446", nomLot, getPatientXDSId(true), "XDSSubmissionSet.patientId"),
                    createExternalIdentifier("ei23","urn:uuid:554ac39e-e3fe-47fe-b233-965d2a147832", nomLot, source_OID, "XDSSubmissionSet.sourceId"),
                    createExternalIdentifier("ei24","urn:uuid:96fdda7c-d067-4183-912e-bf5ee74998a8", nomLot, submissionSet_OID, "XDSSubmissionSet.uniqueId") };

            return RegistryPackageType;
        }


        /// <summary>
        /// Numeric code of the status that a change leads to: archive 2, unarchive 1, delete 3,
        /// deprecate 4, and 0 for Change_Rien.
        /// </summary>
        public static int getNouveauStatus(XDSDocumentBaseService.eChangeAttribut changementAttributs)
        {
            if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Archiver)
                return 2;
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Desarchiver)
                return 1;
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Supprimer)
                return 3;
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Obsolete)
                return 4;
            return 0;
        }

        /// <summary>
        /// Registry status string a change sets, sent as NewStatus in createXDSb. Change_Rien gives
        /// "".
        /// </summary>
        private static string getNouveauStatusString(XDSDocumentBaseService.eChangeAttribut changementAttributs)
        {
            if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Archiver)
                return "urn:asip:ci-sis:2010:StatusType:Archived";
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Desarchiver)
                return "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved";
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Supprimer)
                return "urn:asip:ci-sis:2010:StatusType:Deleted";
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Obsolete)
                return "urn:oasis:names:tc:ebxml-regrep:StatusType:Deprecated";
            return "";
        }

        /// <summary>
        /// Status a document must currently have for the change to apply. Archive, delete and
        /// deprecate start from Approved, and unarchive starts from Archived.
        /// </summary>
        public static string getStatusAChercher(XDSDocumentBaseService.eChangeAttribut changementAttributs)
        {
            if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Archiver)
                return "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved";
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Desarchiver)
                return "urn:asip:ci-sis:2010:StatusType:Archived";
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Supprimer)
                return "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved";
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Obsolete)
                return "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved";
            return "";
        }

        /// <summary>
        /// Retourne le status en fonction de la chaine
        /// </summary>
        /// <param name="statut"></param>
        /// <returns></returns>
        public static XDSDocumentBaseService.eChangeAttribut getEnumStatut(string statut)
        {
            if (statut == "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved")
                return XDSDocumentBaseService.eChangeAttribut.Change_Desarchiver;
            else if (statut == "urn:asip:ci-sis:2010:StatusType:Archived")
                return XDSDocumentBaseService.eChangeAttribut.Change_Archiver;
            else if (statut == "urn:asip:ci-sis:2010:StatusType:Deleted")
                return XDSDocumentBaseService.eChangeAttribut.Change_Supprimer;
            else if (statut == "urn:oasis:names:tc:ebxml-regrep:StatusType:Deprecated")
                return XDSDocumentBaseService.eChangeAttribut.Change_Obsolete;
            return XDSDocumentBaseService.eChangeAttribut.Change_Rien;
        }


        /// <summary>
        /// French display label for a status. Any unknown string is returned unchanged rather than
        /// as "".
        /// </summary>
        public static string getLibelleStatut(string statut)
        {
            if (statut == "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved")
                return "Valide";
            else if (statut == "urn:asip:ci-sis:2010:StatusType:Archived")
                return "Archivé";
            else if (statut == "urn:asip:ci-sis:2010:StatusType:Deleted")
                return "Supprimé";
            else if (statut == "urn:oasis:names:tc:ebxml-regrep:StatusType:Deprecated")
                return "Obsolète";
            return statut;
        }


        /// <summary>
        /// Les fichiers acceptés dans un document à corps non structuré : extension, type MIME et
        /// format XDS (JDV_J60-FormatCode-DMP).
        /// </summary>
        private static readonly string[,] typesFichiers = {
            { ".pdf", "application/pdf", "urn:ihe:iti:xds-sd:pdf:2008" },
            { ".txt", "text/plain", "urn:ihe:iti:xds-sd:text:2008" },
            { ".rtf", "text/rtf", "urn:ihe:iti:xds:2017:mimeTypeSufficient" },
            { ".jpg", "image/jpeg", "urn:ihe:iti:xds:2017:mimeTypeSufficient" },
            { ".jpeg", "image/jpeg", "urn:ihe:iti:xds:2017:mimeTypeSufficient" },
            { ".tif", "image/tiff", "urn:ihe:iti:xds:2017:mimeTypeSufficient" },
            { ".tiff", "image/tiff", "urn:ihe:iti:xds:2017:mimeTypeSufficient" }
        };

        /// <summary>
        /// Cherche une valeur dans la colonne colonneCherchee de typesFichiers (sans tenir compte de
        /// la casse) et rend celle de la colonne colonneRendue, ou "" pour un type non accepté.
        /// </summary>
        private static string chercherTypeFichier(int colonneCherchee, string valeur, int colonneRendue)
        {
            // Linear scan where the first matching row wins. That is why "image/jpeg" maps back to
            // ".jpg" and "image/tiff" to ".tif". A null value matches no row and yields "".
            for (int i = 0; i < typesFichiers.GetLength(0); i++)
            {
                if (string.Equals(typesFichiers[i, colonneCherchee], valeur, StringComparison.OrdinalIgnoreCase))
                    return typesFichiers[i, colonneRendue];
            }
            return "";
        }

        /// <summary>
        /// Format XDS d'un fichier d'après son extension (".pdf" donne urn:ihe:iti:xds-sd:pdf:2008).
        /// </summary>
        public static string getXDSTypeFromExtension(string extension)
        {
            return chercherTypeFichier(0, extension, 2);
        }

        /// <summary>
        /// Type MIME d'un fichier d'après son extension (".jpg" donne image/jpeg).
        /// </summary>
        private static string getTypeFromExtension(string extension)
        {
            return chercherTypeFichier(0, extension, 1);
        }

        /// <summary>
        /// Extension de fichier d'un type MIME, point compris ("application/pdf" donne ".pdf").
        /// </summary>
        public static string getExtensionFromType(string type)
        {
            return chercherTypeFichier(1, type, 0);
        }

        /// <summary>
        /// Object count by case. A new document gives package, document, signature and three
        /// associations, so 6, or 7 with an RPLC. Without a signature that drops to 3, or 4 with an
        /// RPLC. A metadata update gives 3 and a status change gives 2.
        /// </summary>
        public SubmitObjectsRequest createXDSb(string Identifiant_Structure, XDSDocumentBaseService.eChangeAttribut changementAttributs, bool update, DateTime dateEnvoi, bool avecSignature = true)
        {
            // A fresh GUID names the submission set on every call, while the document and
            // signature use fixed symbolic ids that the associations reference.
            string nomLot = "urn:uuid:" + Guid.NewGuid().ToString();
            string nom_doc = "Document01";
            string nom_signature = "Signature01";

            // The signature and the submission time are dated one second after the document.
            DateTime dateEnvoiSignature = dateEnvoi.AddSeconds(1);

            int nbObjets = 1;//RegistryPackage
            if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Rien && !update)
            {
                nbObjets += 5;//Document + Signature + Association*5 ou 6
                if (ancienneInstanceDocumentId.Length > 0)
                    nbObjets++;//avec remplacement Association*6
            }
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Rien)
                nbObjets += 2;
            else
                nbObjets += 1;

            // indexAssociation is the next free slot of the object list, and iNumAssoc numbers the
            // association ids "association1", "association2" and so on.
            int indexAssociation = 0;
            int iNumAssoc = 1;
            SubmitObjectsRequest SubmitObjectsRequest = new SubmitObjectsRequest();
            // Without a signature the signature entry and its two associations are not built,
            // hence the three fewer objects.
            if(avecSignature==false && changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Rien && !update)
                nbObjets -= 3;
            SubmitObjectsRequest.RegistryObjectList = new IdentifiableType[nbObjets];

            SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = creerRegistryPackage(nomLot, dateEnvoiSignature);

            if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Rien && !update)
            {
                SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = creerDocument(nom_doc, AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure, dateEnvoi, update);
                if(avecSignature)//Sinon cela produit un message d'erreur DMP
                    SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = creerSignature(nom_signature, AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure, dateEnvoiSignature, update);
                // Every association carries SubmissionSetStatus "Original".
                SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = createAssociation("urn:oasis:names:tc:ebxml-regrep:AssociationType:HasMember", "association" + iNumAssoc++, nomLot, nom_doc, new SlotType1[] { createSlot("SubmissionSetStatus", "Original") });//Document de type 2 (Voir doc DMP pour information), avec son ID
                if (avecSignature)//Sinon cela produit un message d'erreur DMP
                    SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = createAssociation("urn:oasis:names:tc:ebxml-regrep:AssociationType:HasMember", "association" + iNumAssoc++, nomLot, nom_signature, new SlotType1[] { createSlot("SubmissionSetStatus", "Original") });
                if (avecSignature)//Sinon cela produit un message d'erreur DMP
                    SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = createAssociation("urn:ihe:iti:2007:AssociationType:signs", "association" + iNumAssoc++, nom_signature, nomLot, new SlotType1[] { createSlot("SubmissionSetStatus", "Original") });//La signature certifie le lot de soumission et non le document seul
                
                // Replacement: an RPLC association from the new document to the old one is added.
                // That is the extra object counted above.
                if (ancienneInstanceDocumentId.Length > 0)
                {
                    // Target id precedence: the raw old id, then the urn:oid form built from
                    // lps_oid, documentOid and the old id when documentOid is set, then
                    // infosDocument.uuid when infosDocument exists.
                    string ancienDocId = ancienneInstanceDocumentId;
                    if (documentOid.Length > 0)
                        ancienDocId = "urn:oid:" + lps_oid + "." + documentOid + "." + ancienneInstanceDocumentId;

                    if (infosDocument != null)
                        ancienDocId = infosDocument.uuid;
                    
                    //NB: DMP accepte des documents inconnus en ajoutant les relations 013
                    SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = createAssociation("urn:ihe:iti:2007:AssociationType:RPLC", "association" + iNumAssoc++, nom_doc, ancienDocId, new SlotType1[] { createSlot("SubmissionSetStatus", "Original") });//Document de type 06 (Voir doc DMP pour information), avec l'ancien ID
                }
            }
            else if (changementAttributs == XDSDocumentBaseService.eChangeAttribut.Change_Rien)
            {
                // Metadata update: a HasMember association to the existing entry carries
                // PreviousVersion from infosDocument, and the rewritten entry follows as the third
                // object.
                SlotType1[] slotType = new SlotType1[] { 
                                                        createSlot("SubmissionSetStatus", "Original"), 
                                                        createSlot("PreviousVersion", infosDocument.version)
                                                        };
                SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = createAssociation("urn:oasis:names:tc:ebxml-regrep:AssociationType:HasMember", "association" + iNumAssoc++, nomLot, ancienneInstanceDocumentId, slotType);

                //-----------------------------------------------------------------------------------------
                //-----------------------------------------------------------------------------------------

                StringBuilder sb = new StringBuilder();
                // Serialises the stored XML node of the existing entry back into text so it can be
                // deserialised into the generated ExtrinsicObjectType class.
                XmlTextWriter ParseurXMLWriterSDA = new XmlTextWriter(new StringWriter(sb));
                infosDocument.nodeDocument.WriteTo(ParseurXMLWriterSDA);
                string xml = sb.ToString();
                // Renames every occurrence, closing tags included, so the element carries the type
                // name the serializer below is built for, in the rim 3.0 namespace.
                xml = xml.Replace("ExtrinsicObject", "ExtrinsicObjectType");
                System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(ExtrinsicObjectType), "urn:oasis:names:tc:ebxml-regrep:xsd:rim:3.0");
                using (StringReader reader = new StringReader(xml))
                {
                    ExtrinsicObjectType extion = (ExtrinsicObjectType)serializer.Deserialize(reader);
                    // Reusing the old entry id makes the submitted entry refer to the existing
                    // registry object.
                    extion.id = ancienneInstanceDocumentId;
                    // Room for up to ten added classifications beyond the old count: the
                    // visibility codes plus an optional type code.
                    ClassificationType[] nouvellesClassifications = new ClassificationType[extion.Classification.Length + 10];
                    bool bExisteTypeDocument = false;
                    int x = extion.Classification.Length;
                    int o = 0;
                    // Copies all old classifications except confidentiality codes other than "N",
                    // which the new visibility codes replace. o is the write position and x the
                    // kept count. Example: author, N, INVISIBLE_PATIENT, type gives x = 3 with the
                    // type code at index 2.
                    for (int w = 0; w < extion.Classification.Length; w++)
                    {
                        if (extion.Classification[w].classificationScheme == "urn:uuid:f4f85eac-e6cb-4883-b524-f2705394840f" && extion.Classification[w].nodeRepresentation != "N")
                        {
                            x--;
                            o--;
                        }
                        else
                        {
                            nouvellesClassifications[o] = extion.Classification[w];
                        }
                        if (extion.Classification[w].classificationScheme == "urn:uuid:f0306f51-975f-434e-a61c-c59651d33983")
                            bExisteTypeDocument = true;
                        o++;
                    }
                    for (int i = 0; i < visibiliteDocument.Length; i++)
                    {
                        nouvellesClassifications[x] = createClassification("urn:uuid:f4f85eac-e6cb-4883-b524-f2705394840f", ancienneInstanceDocumentId, "cla" + System.Convert.ToString(16 + i), "JDV_J58-ConfidentialityCode-DMP.xml", visibiliteDocument[i]);
                        x++;
                    }
                    // A type code, under the scheme paired with JDV_J66-TypeCode, is added only if
                    // the old entry had none.
                    if (!bExisteTypeDocument)
                    {
                        nouvellesClassifications[x] = createClassification("urn:uuid:f0306f51-975f-434e-a61c-c59651d33983", ancienneInstanceDocumentId, "cla65", "JDV_J66-TypeCode-DMP.xml", codeTypeDocument);
                        x++;
                    }
                    // Shrinks the array to x+1 entries before attaching it to the entry.
                    Array.Resize<ClassificationType>(ref nouvellesClassifications, x+1);
                    extion.Classification = nouvellesClassifications;

                    SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = extion;
                }
            }
            else
            {
                // Status change: one UpdateAvailabilityStatus association from the submission set
                // to the document, sending the current status and the new status string.
                SlotType1[] slotType = new SlotType1[] { createSlot("OriginalStatus", infosDocument.status), 
                                                         createSlot("NewStatus", getNouveauStatusString(changementAttributs))//Archive Déarchiver Supprimer
                                                       };

                // The logical id lid is preferred when present, otherwise the entry uuid is used.
                string ancienDocId = infosDocument.uuid;
                if (infosDocument.lid != null && infosDocument.lid.Length > 0)
                    ancienDocId = infosDocument.lid;
                
                SubmitObjectsRequest.RegistryObjectList[indexAssociation++] = createAssociation("urn:ihe:iti:2010:AssociationType:UpdateAvailabilityStatus", "association" + iNumAssoc++, nomLot, ancienDocId, slotType);
            }

            return SubmitObjectsRequest;
        }

        /// <summary>
        /// Builds a registry association between two ids of the request. The object type is fixed,
        /// and the source, target and slots are passed through unchanged.
        /// </summary>
        private static AssociationType1 createAssociation(string associationType, string id, string sourceObject, string targetObject, SlotType1[] slots)
        {
            AssociationType1 association = new AssociationType1();
            association.associationType = associationType;
            association.id = id;
            association.objectType = "urn:oasis:names:tc:ebxml-regrep:ObjectType:RegistryObject:Association";//AssociationType
            association.sourceObject = sourceObject;
            association.targetObject = targetObject;
            association.Slot = slots;
            return association;
        }



        /// <summary>
        /// Delegates to the four-argument overload, then adds a French UTF8 Name such as
        /// "XDSDocumentEntry.patientId" to the identifier.
        /// </summary>
        private static ExternalIdentifierType createExternalIdentifier(string id, string identificationScheme, string registryObject, string value, string name)
        {
            ExternalIdentifierType identifier = createExternalIdentifier(id, identificationScheme, registryObject, value);
            identifier.Name = createInternationalStringType(name, "FR", "UTF8");
            return identifier;
        }


    }
}
