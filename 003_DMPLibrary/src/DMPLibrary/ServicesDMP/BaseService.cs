/*
 * Builds the patient identifiers and the signed VIHF XML element that service calls carry, and
 * holds patient, document and practitioner fields for those calls. rafraichirVIHF first makes sure
 * a signing certificate is loaded. getVIHF then fills a VIHF model from the shared
 * AuthentificationUtil instance, the static access settings and roles looked up in code tables.
 * The model is turned into an XML element kept in the static vihfElement, with its timestamp in
 * dateVIHF. Role lookups go through creerRoleDeTableEtCode, which reads either semicolon-separated
 * .jv files or XML tables cached per table name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using DMPLibrary.Tools;
using DMPLibrary.VIHF;
using static structures_publiques_generales;

namespace DMPLibrary.ServicesDMP
{
    public class BaseService
    {
        /// <summary>
        /// Static, so every instance shares it; rafraichirVIHF sets it to UTC just before signing
        /// and passes it into the XML element.
        /// </summary>
        public static DateTime dateVIHF;
        public bool carteDeTest = false;
        public string[] visibiliteDocument;

        private bool forcerAppelDuService = false;
        private bool useVitale = false;
        private bool directCall = false;
        private string nature = null;
        private string numserie = null;
        private string code_Regime = null;
        private string code_Caisse = null;
        private string code_Centre = null;
        public string nom_Usuel = null;
        public string nom_Famille = null;
        public string prenom_Beneficiaire = null;
        public string prenom_Utilise = null;
        private string NIR_Beneficiaire = null;
        private string cle_NIR_Beneficiaire = null;
        private string identifiant_Type = null;
        private string cle_Identifiant_Type = null;
        private string type_Carte = null;
        public string cle_Id_National = null;
        public string instanceLogiciel = null;
        public int numeroVersion;

        public string patientIns = "";
        public string patientInsOld = "";
        /// <summary>
        /// These access settings are static and shared by all instances; rafraichirVIHF reads
        /// connexionSecrete and modeAccesRaison when it builds the token.
        /// </summary>
        public static DMPLibrary.VIHF.tPurposeOfUse purposeOfUseDMP = DMPLibrary.VIHF.tPurposeOfUse.Normal;
        public static string modeAccesRaison = "";
        public static bool connexionSecrete = false;
        public static string NIR_Assure = null;
        public static string _oidNIRPatient = "";
        public string sexePatient = "F";
        public List<string> telsPatient = new List<string>();
        public static XmlElement vihfElement = null;
        public static CDAReader.adresseStruct adressePatient = null;
        public static string hl7Uri = "urn:hl7-org:v3";
        public static string date_Naissance = null;
        public string villeNaissance = "";
        public string codePostalNaissance = "";
        public string codeLieuDeNaissance = "";
        public string titreDocument = "";
        public string commentaireDocument = "";
        public string classeDocument = "";
        public string codeTypeDocument = "";
        public string codeMaladieCIM10 = "";
        public string libelleMaladieCIM10 = "";
        public string documentPath = "";
        private string date_Certification_NIR = "";
        public string rang = "1";
        public static string ident_medecin_effectuant_acte = "";
        public string nom_medecin_effectuant_acte = "";
        public string prenom_medecin_effectuant_acte = "";
        public string adresseMedecin = "";
        public string telMedecin = "";
        public string mailMedecin = "";

        public string documentOid = "5379.1.10.3";
        public string ancienneInstanceDocumentId = "";
        public string instanceDocumentId = "311217235959";
        public string patient_id = "0456789999";

        public static bool useCPS = true;
        public static bool useCPSSansFacturation = false;
        public static string oidINSC_Test = "1.2.250.1.213.1.4.6";
        public static string oidINSC_Prod = "1.2.250.1.213.1.4.2";
        public static string oidNIR_Test = "1.2.250.1.213.1.4.10";
        public static string oidNIA = "1.2.250.1.213.1.4.9";
        public static string oidNIR_Prod = "1.2.250.1.213.1.4.8";
        /// <summary>
        /// Starts equal to oidNIR_Prod, but it is a plain static field, so whatever value it holds
        /// at call time goes into identifiers built by getPatientXDSIdDeINS.
        /// </summary>
        public static string oidNIR = oidNIR_Prod;
        public static string oidGestionDePersonnes = "1.2.250.1.71.4.2.1";
        public static string oidOrganisation = "1.2.250.1.71.4.2.2";

        public static string lps_nom = "TELTAREX";
        public static string lps_oid = "1.2.250.1.568.2";
        public static string lps_version = "9.04";
        public static string lps_homologation = "HOMOLOGATION-ID-PLACEHOLDER";
        public static bool debugMode = false;

        public static string getPatientINSXDSId(string patientIns, bool shortVersion = false)
        {
            string patientID = "";

            // For "123" with shortVersion false the result is "123^^^&" + oidINSC_Prod +
            // "&ISO^INS-C^^"; the short form stops before the trailing "^^".
            patientID = patientIns + "^^^&" + oidINSC_Prod + "&ISO^INS-C";
			if(!shortVersion)
	            patientID += "^^";

            return patientID;
        }

        public static Role creerRoleDeTableEtCode_jv(string table, string code)
        {
            // The table is read whole from the "tables" folder under the application instance
            // path; a missing file makes File.Open throw, which is not caught here.
            FileStream fs = System.IO.File.Open(CommonServices.cheminInstanceApplication + "/tables/" + table, System.IO.FileMode.Open, System.IO.FileAccess.Read);
            byte[] bytes = getBytesFromStream(fs);
            fs.Close();

            String SYSTEM;

            //On regarde si le fichier comprend le BOM UTF-8, pour un fichier UTF-8 qui commence par é ou è il comprendra obligatoirement 239 187 191. Néanmoins un fichier UTF-8 sans BOM semble supporter aussi ces caractères, d'où la comparaison con un fichier pure ANSI.
            if (bytes.Length >= 3 && bytes[0] == (char)239 && bytes[1] == (char)187 && bytes[2] == (char)191)//UTF-8 avec BOM
                SYSTEM = System.Text.Encoding.UTF8.GetString(bytes, 3, bytes.Length - 3);
            else
                SYSTEM = System.Text.Encoding.GetEncoding("iso8859-1").GetString(bytes);

            // The same array is reused as the separator: first '\n' to split lines, then ';' to
            // split fields.
            char[] sep = new char[] { '\n' };

            //premiere sepration sur le code de retour
            string[] myTab = SYSTEM.Split(sep);
            sep[0] = ';';

            int i = 0;

            string codeSystem = "";
			string libelle = "";
            for (i = 0; i < myTab.Length; i++)
            {
                string[] ligne = myTab[i].Split(sep);
                // Only lines with at least three fields match, and field 1 is the code; the first
                // match wins. For the line "X;42;Libelle\r" and code "42", codeSystem is "X" and
                // the label is "Libelle".
                if (ligne.Length >= 3 && ligne[1] == code)
                {
                    
                    codeSystem = ligne[0];
                    libelle = ligne[2];
                    // Lines are split on '\n' only, so CRLF files leave a '\r' on the last field,
                    // which is removed here.
                    if(libelle.Length > 0 && libelle[libelle.Length-1] == '\r')
                        libelle = libelle.Substring(0,libelle.Length-1);
                    break;
                }
            }
			
			// With no matching line a Role is still returned, with empty codeSystem and label, so
			// the .jv path never gives null to callers that test for it.
			return new DMPLibrary.VIHF.Role(code,codeSystem,libelle);
        }

        public static Role getRoleFromCode(Role[] RoleArray, string codeDoc)
        {
            // Linear search returning the first Role whose code equals codeDoc exactly, or null
            // when none does.
            for (int i = 0; i < RoleArray.Length; ++i)
            {
                if (RoleArray[i].code == codeDoc)
                    return RoleArray[i];
            }
            return null;
        }

        /// <summary>
        /// Cache of XML tables keyed by table name, filled on first use and never cleared, so a
        /// table is loaded from disk once.
        /// </summary>
        public static Dictionary<string, Role[]> dico_roles = new Dictionary<string, Role[]>();

        public static Role creerRoleDeTableEtCode_xml(string table, string code)
        {
            Role[] list_roles;
            // On a cache hit the lookup runs on the stored array without reloading the table.
            if (dico_roles.ContainsKey(table))
                return getRoleFromCode(dico_roles[table], code);

            list_roles = Tables.chargerTableBase_xml(table);
            dico_roles.Add(table, list_roles);
            return getRoleFromCode(list_roles, code);
        }

        public static Role creerRoleDeTableEtCode(string table, string code)
        {
            // Dispatch is by exact, case-sensitive extension; any other extension yields null.
            if (Path.GetExtension(table) == ".jv")
                return creerRoleDeTableEtCode_jv(table, code);
            if (Path.GetExtension(table) == ".xml")
                return creerRoleDeTableEtCode_xml(table, code);
            return null;
        }

        protected static byte[] getBytesFromStream(Stream ms)
        {
            // The buffer is sized from the stream length up front, and the loop keeps reading
            // because Read may return fewer bytes than asked; if the stream ends early, the rest
            // of the buffer stays zero.
            byte[] buffer = new byte[ms.Length];
            int toRead = (int)ms.Length;
            int read = 0;
            while (toRead > 0)
            {
                int justRead = ms.Read(buffer, read, toRead);
                if (justRead == 0)
                    break; // the end
                read += justRead;
                toRead -= justRead;
            }
            toRead = buffer.Length;
            return buffer;
        }

        public static string getPatientXDSIdDeINS(string patientInsLoc, bool shortVersion = false)
        {
            string patientID = "";

            // This one literal value gets its own fixed assigning-authority OID; every other value
            // uses the current oidNIR. With shortVersion false, "^^" is appended as in
            // getPatientINSXDSId.
            if (patientInsLoc == "255069999999934")
                patientID = patientInsLoc + "^^^&1.2.250.1.213.1.4.11&ISO^NH";
            else
                patientID = patientInsLoc + "^^^&" + oidNIR + "&ISO^NH";

			if(!shortVersion)
	            patientID += "^^";

            return patientID;
        }
        /// <summary>
        /// Same as getPatientXDSIdDeINS applied to this instance's patientIns.
        /// </summary>
        public string getPatientXDSId(bool shortVersion = false)
        {
            return getPatientXDSIdDeINS(patientIns,shortVersion);
        }

		/// <summary>
		/// Rafraichit si besoin le VIHF
		/// </summary>
		/// <param name="patientIns"></param>
        public static void rafraichirVIHF(string patientIns)
        {
            // When no signing certificate is loaded and CPS use has not been cancelled, the card
            // is read. The method then joins the certificate-loading thread, if any, so the
            // certificate can be in place before signing.
            if ((AuthentificationUtil.AuthentificationUtil_instance.signatureCertificate == null) && (!structures_publiques_cps.annuleCPS))
            {
                MELDEREN_librairie.LireCPS_DossierPatient();
                if (CommonServices.chargementCertificatsThread != null)
                    CommonServices.chargementCertificatsThread.Join();
            }
			
			
            // The static connexionSecrete and modeAccesRaison are passed in, so the token reflects
            // whatever values were last set on the class.
            VIHF.VIHF lVIHF = getVIHF(patientIns,connexionSecrete,modeAccesRaison);
            // If getVIHF fails to build a role it returns null, and vihfElement and dateVIHF keep
            // their previous values.
            if (lVIHF != null)
            {
                // An identifier is added to the element only in the mode that does not use the CPS
                // card.
                bool AddId = !useCPS;
                dateVIHF = DateTime.UtcNow;
                vihfElement = lVIHF.getVIHFXmlElement(AuthentificationUtil.AuthentificationUtil_instance.signatureCertificate, AddId, useCPS, dateVIHF);
            }
        }

        public static VIHF.VIHF getVIHF(string patientInsLoc, bool connexionSecrete, string modeAccesRaison)
        {
            VIHF.VIHF VIHFModel = new VIHF.VIHF();

            if (useCPS)
            {
                // With a card, the sector comes from the RPPS sector code looked up in the J61
                // table, with SA07 as the fallback when the code is not found.
                VIHFModel.NameId = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National;
                Role lRole = creerRoleDeTableEtCode("JDV_J61-HealthcareFacilityTypeCode-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.secteurActiviteRPPS);
                if (lRole == null)
                    VIHFModel.Secteur_Activite = "SA07^1.2.250.1.71.4.2.4";
                else
                    VIHFModel.Secteur_Activite = lRole.code + "^" + lRole.codeSystem;
            }
            else
            {
                // NameId is built the same way in both branches; only the sector differs, fixed to
                // SA05 here.
                VIHFModel.NameId = AuthentificationUtil.AuthentificationUtil_instance.type_Id_National + AuthentificationUtil.AuthentificationUtil_instance.id_National;
                VIHFModel.Secteur_Activite = "SA05^1.2.250.1.71.4.2.4";
            }
            VIHFModel.Identifiant_Structure = AuthentificationUtil.AuthentificationUtil_instance.identifiant_structure;
            // The certificate subject is rewritten key by key, "G=" to "GN=" and then "S=" to
            // "ST=", to form the Issuer value.
            VIHFModel.Issuer = AuthentificationUtil.AuthentificationUtil_instance.certificateSubject.Replace("G=", "GN=");
            VIHFModel.Issuer = VIHFModel.Issuer.Replace("S=", "ST=");
            VIHFModel.LPS_Version = lps_version;
            VIHFModel.LPS_ID = lps_oid;
            VIHFModel.LPS_ID_HOMOLOGATION_DMP = lps_homologation;
            VIHFModel.LPS_Nom = lps_nom;
            VIHFModel.purposeOfuse = new DMPLibrary.VIHF.PurposeOfUse(purposeOfUseDMP);
            VIHFModel.modeAccesRaison = modeAccesRaison;
            VIHFModel.connexionSecrete = connexionSecrete;
            if (!string.IsNullOrEmpty(patientInsLoc))
            {
                // The resource identifier uses the short form without the trailing "^^" and is set
                // only when a patient identifier is given.
                VIHFModel.Ressource_Id = BaseService.getPatientXDSIdDeINS(patientInsLoc, true);
            }

            VIHFModel.Ressource_URN = "urn:dmp";

            string _SECRETAIRE = "EMPLOYE";
            // The secretariat role is used when the practitioner's surname is "EMPLOYE" or the
            // user is not a physician; otherwise the role comes from the profession code.
            if ((AuthentificationUtil.AuthentificationUtil_instance.nom_Patronymique_medecin == _SECRETAIRE) || (!AuthentificationUtil.AuthentificationUtil_instance.estMedecin))
            {
                Role roleSec = creerRoleDeTableEtCode("JDV_J65-SubjectRole-DMP.xml", "SECRETARIAT_MEDICAL");
                if (roleSec == null)
                {
                    CommonServices.Log("Impossible de creer le Role : SECRETARIAT_MEDICAL");
                    // Any failed role lookup logs and returns null, so no token is built with an
                    // incomplete role list.
                    return null;
                }
                else
                    VIHFModel.addRole(roleSec);
            }
            else
            {
                Role role1 = creerRoleDeTableEtCode("JDV_J65-SubjectRole-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.profession);
                if (role1 == null)
                {
                    CommonServices.Log("Impossible de creer le Role : " + AuthentificationUtil.AuthentificationUtil_instance.profession);
                    return null;
                }
                else
                    VIHFModel.addRole(role1);
                // For profession codes "10" and "21" a second role is added from the RPPS skill
                // code, looked up in the same J65 table.
                if ((AuthentificationUtil.AuthentificationUtil_instance.profession == "10") || (AuthentificationUtil.AuthentificationUtil_instance.profession == "21"))
                {
                    Role role2 = creerRoleDeTableEtCode("JDV_J65-SubjectRole-DMP.xml", AuthentificationUtil.AuthentificationUtil_instance.savoirFaireRPPS);
                    if (role2 == null)
                    {
                        CommonServices.Log("Impossible de creer le Role : " + AuthentificationUtil.AuthentificationUtil_instance.savoirFaireRPPS);
                        return null;
                    }
                    else
                        VIHFModel.addRole(role2);
                }
            }
            return VIHFModel;
        }
    }
}
