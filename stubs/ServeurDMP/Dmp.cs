// The DMP's services as 003's DMP services call them (see ServeurDMP.cs): patients (record status,
// creation) and their search (IHE PDQ), the professional's authorisation on a patient's record, and the
// XDS.b registry and repository (submission, stored queries, status and metadata updates, retrieval).
// What it receives is kept in its data folder: patients.xml, autorisations.xml, registre.xml (the ebRIM
// objects) and documents/ (the documents, by unique id).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Xml.Linq;

namespace ServeurDMP
{
    public class Dmp
    {
        static readonly XNamespace Hl7 = "urn:hl7-org:v3";
        static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";
        static readonly XNamespace Rim = "urn:oasis:names:tc:ebxml-regrep:xsd:rim:3.0";
        static readonly XNamespace Rs = "urn:oasis:names:tc:ebxml-regrep:xsd:rs:3.0";
        static readonly XNamespace Lcm = "urn:oasis:names:tc:ebxml-regrep:xsd:lcm:3.0";
        static readonly XNamespace Query = "urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0";
        static readonly XNamespace Xds = "urn:ihe:iti:xds-b:2007";
        static readonly XNamespace Hab = "urn:si-dmp-habilitations";

        const string OidDmp = "1.2.250.1.213.4.1.1.1";
        /// <summary>This stand-in's repository unique id.</summary>
        public const string IdEntrepot = "1.2.250.1.213.4.1.1.2";
        const string Approuve = "urn:oasis:names:tc:ebxml-regrep:StatusType:Approved";
        const string Obsolete = "urn:oasis:names:tc:ebxml-regrep:StatusType:Deprecated";
        const string SchemaPatientDocument = "urn:uuid:58a6f841-87b3-4a3e-92fd-a8ffeff98427";
        const string SchemaIdUniqueDocument = "urn:uuid:2e82c1f6-a085-4c72-9da3-8640a32e42ab";
        const string SchemaPatientLot = "urn:uuid:6b5aea1a-874d-4603-a4bc-96a0a7b38446";
        const string SchemaTypeDocument = "urn:uuid:f0306f51-975f-434e-a61c-c59651d33983";
        const string SchemaConfidentialite = "urn:uuid:f4f85eac-e6cb-4883-b524-f2705394840f";

        readonly string dossier;
        readonly object verrou = new object();
        readonly XElement patients, autorisations, registre;

        public Dmp(string dossier, string patientsInitiaux)
        {
            this.dossier = dossier;
            Directory.CreateDirectory(Path.Combine(dossier, "documents"));
            patients = Charger("patients.xml", File.Exists(patientsInitiaux) ? patientsInitiaux : null);
            autorisations = Charger("autorisations.xml", null);
            registre = Charger("registre.xml", null);
        }

        XElement Charger(string nom, string initial)
        {
            string f = Path.Combine(dossier, nom);
            if (File.Exists(f)) return XElement.Load(f);
            if (initial != null) return XElement.Load(initial);
            return new XElement(Path.GetFileNameWithoutExtension(nom));
        }

        void Enregistrer()
        {
            patients.Save(Path.Combine(dossier, "patients.xml"));
            autorisations.Save(Path.Combine(dossier, "autorisations.xml"));
            registre.Save(Path.Combine(dossier, "registre.xml"));
        }

        /// <summary>Answers one request of a service, from the action its header names.</summary>
        public XElement Traiter(string service, RequeteSoap r)
        {
            lock (verrou)
            {
                switch (r.Action)
                {
                    case "urn:hl7-org:v3:PRPA_IN201307UV02": return EtatDossier(r);
                    case "urn:hl7-org:v3:PRPA_IN201311UV02": return CreerPatient(r);
                    case "urn:hl7-org:v3:PRPA_IN201305UV02": return RechercherPatients(r);
                    case "urn:si-dmp-habilitations:HabilitationsEndPoint:setAuthorization": return Autoriser(r);
                    case "urn:ihe:iti:2007:ProvideAndRegisterDocumentSet-b": return Reponse(Deposer(r));
                    case "urn:ihe:iti:2007:RegistryStoredQuery": return Rechercher(r);
                    case "urn:ihe:iti:2010:UpdateDocumentSet": return Reponse(MettreAJour(r));
                    case "urn:ihe:iti:2007:RetrieveDocumentSet": return Recuperer(r);
                }
                throw new FauteSoap("DMPInvalidRequest", "Opération inconnue du service " + service + " : " + r.Action);
            }
        }

        // ------------------------------------------------------------------------ patients

        XElement Patient(string ins)
        {
            return patients.Elements("patient").FirstOrDefault(p => (string)p.Attribute("ins") == ins);
        }

        XElement Autorisation(string professionnel, string ins)
        {
            return autorisations.Elements("autorisation").FirstOrDefault(a => (string)a.Attribute("professionnel") == professionnel && (string)a.Attribute("ins") == ins);
        }

        /// <summary>The patient's INS in an XDS or VIHF patient id ("INS^^^&amp;oid&amp;ISO^NH").</summary>
        static string Ins(string id)
        {
            id = (id ?? "").Trim('\'', ' ');
            int i = id.IndexOf("^^^");
            return i < 0 ? id : id.Substring(0, i);
        }

        static XElement Entete(string interaction, XElement requete)
        {
            XElement emetteur = requete.Element(Hl7 + "sender")?.Element(Hl7 + "device")?.Element(Hl7 + "id");
            return new XElement("entete",
                new XElement(Hl7 + "id", new XAttribute("root", OidDmp), new XAttribute("extension", Guid.NewGuid().ToString("N"))),
                new XElement(Hl7 + "creationTime", new XAttribute("value", DateTime.Now.ToString("yyyyMMddHHmmss"))),
                new XElement(Hl7 + "interactionId", new XAttribute("root", "2.16.840.1.113883.1.6"), new XAttribute("extension", interaction)),
                new XElement(Hl7 + "processingCode", new XAttribute("code", "P")),
                new XElement(Hl7 + "processingModeCode", new XAttribute("code", "T")),
                new XElement(Hl7 + "acceptAckCode", new XAttribute("code", "NE")),
                new XElement(Hl7 + "receiver", new XAttribute("typeCode", "RCV"), Appareil((string)emetteur?.Attribute("root") ?? "")),
                new XElement(Hl7 + "sender", new XAttribute("typeCode", "SND"), Appareil(OidDmp)));
        }

        static XElement Appareil(string oid)
        {
            return new XElement(Hl7 + "device", new XAttribute("classCode", "DEV"), new XAttribute("determinerCode", "INSTANCE"), new XElement(Hl7 + "id", new XAttribute("root", oid)));
        }

        static XElement Accuse(string type, XElement requete, string code = null, string texte = null)
        {
            XElement a = new XElement(Hl7 + "acknowledgement", new XAttribute("typeCode", type),
                new XElement(Hl7 + "targetMessage", new XElement(requete.Element(Hl7 + "id"))));
            if (code != null)
                a.Add(new XElement(Hl7 + "acknowledgementDetail", new XAttribute("typeCode", "E"),
                    new XElement(Hl7 + "code", new XAttribute("code", code)), new XElement(Hl7 + "text", texte)));
            return a;
        }

        static XElement Message(string nom, params object[] contenu)
        {
            return new XElement(Hl7 + nom, new XAttribute("ITSVersion", "XML_1.0"), new XAttribute(XNamespace.Xmlns + "xsi", Xsi), contenu);
        }

        /// <summary>The record status query (PRPA_IN201307UV02): does the record exist, and the asker's authorisation.</summary>
        XElement EtatDossier(RequeteSoap r)
        {
            string ins = (string)r.Corps.Descendants(Hl7 + "patientIdentifier").Elements(Hl7 + "value").Attributes("extension").FirstOrDefault();
            XElement patient = Patient(ins);
            XElement autorisation = Autorisation(r.Professionnel, ins);
            List<object> contenu = Entete("PRPA_IN201308UV02", r.Corps).Elements().Cast<object>().ToList();
            if (patient != null)
            {
                contenu.Add(new XElement(Hl7 + "attentionLine", new XElement(Hl7 + "keyWordText", new XAttribute("code", "AUTORISATION")),
                    new XElement(Hl7 + "value", new XAttribute(Xsi + "type", "CV"), new XAttribute("code", autorisation == null ? "NON_EXISTE" : "VALIDE"))));
                contenu.Add(new XElement(Hl7 + "attentionLine", new XElement(Hl7 + "keyWordText", new XAttribute("code", "STATUT_MT")),
                    new XElement(Hl7 + "value", new XAttribute(Xsi + "type", "BL"), new XAttribute("value", autorisation != null && (bool)autorisation.Attribute("medecinTraitant") ? "true" : "false"))));
            }
            contenu.Add(Accuse("AA", r.Corps));
            XElement controle = new XElement(Hl7 + "controlActProcess", new XAttribute("classCode", "CACT"), new XAttribute("moodCode", "EVN"));
            if (patient != null)
                controle.Add(new XElement(Hl7 + "subject", new XAttribute("typeCode", "SUBJ"), new XElement(Hl7 + "registrationEvent", new XAttribute("classCode", "REG"), new XAttribute("moodCode", "EVN"),
                    new XElement(Hl7 + "statusCode", new XAttribute("code", "active")),
                    new XElement(Hl7 + "subject1", new XAttribute("typeCode", "SBJ"), new XElement(Hl7 + "patient", new XAttribute("classCode", "PAT"),
                        new XElement(Hl7 + "id", new XAttribute("root", (string)patient.Attribute("oid")), new XAttribute("extension", ins)),
                        new XElement(Hl7 + "statusCode", new XAttribute("code", (string)patient.Attribute("statut"))))))));
            controle.Add(new XElement(Hl7 + "queryAck", new XElement(Hl7 + "queryResponseCode", new XAttribute("code", patient == null ? "NF" : "OK"))));
            contenu.Add(controle);
            return Message("PRPA_IN201308UV02", contenu.ToArray());
        }

        /// <summary>
        /// The record creation (PRPA_IN201311UV02): the patient's INS, names, sex and birth date are kept
        /// and the professional who creates it is authorised on it.
        /// </summary>
        XElement CreerPatient(RequeteSoap r)
        {
            XElement p = r.Corps.Descendants(Hl7 + "patient").First();
            XElement id = p.Element(Hl7 + "id");
            string ins = (string)id.Attribute("extension");
            XElement personne = p.Element(Hl7 + "patientPerson");
            XElement nom = personne?.Element(Hl7 + "name");
            object accuse;
            if (Patient(ins) != null)
                accuse = Accuse("AE", r.Corps, "DMPPatientAlreadyExists", "Le DMP de ce patient existe déjà");
            else
            {
                patients.Add(new XElement("patient", new XAttribute("ins", ins), new XAttribute("oid", (string)id.Attribute("root") ?? ""),
                    new XAttribute("nom", (string)nom?.Elements(Hl7 + "family").FirstOrDefault() ?? ""),
                    new XAttribute("prenom", (string)nom?.Element(Hl7 + "given") ?? ""),
                    new XAttribute("sexe", (string)personne?.Element(Hl7 + "administrativeGenderCode")?.Attribute("code") ?? ""),
                    new XAttribute("naissance", (string)personne?.Element(Hl7 + "birthTime")?.Attribute("value") ?? ""),
                    new XAttribute("statut", "active")));
                if (Autorisation(r.Professionnel, ins) == null)
                    autorisations.Add(new XElement("autorisation", new XAttribute("professionnel", r.Professionnel), new XAttribute("ins", ins), new XAttribute("medecinTraitant", false)));
                Enregistrer();
                accuse = Accuse("AA", r.Corps);
            }
            return Message("MCCI_IN000002UV01", Entete("MCCI_IN000002UV01", r.Corps).Elements(), accuse);
        }

        /// <summary>
        /// The patient search (IHE PDQ, PRPA_IN201305UV02): the patients whose name starts with the
        /// family name asked, and given name and birth date when asked.
        /// </summary>
        XElement RechercherPatients(RequeteSoap r)
        {
            XElement parametres = r.Corps.Descendants(Hl7 + "parameterList").FirstOrDefault();
            XElement nom = parametres?.Element(Hl7 + "livingSubjectName")?.Element(Hl7 + "value");
            string famille = ((string)nom?.Element(Hl7 + "family") ?? "").ToUpperInvariant();
            string prenom = ((string)nom?.Element(Hl7 + "given") ?? "").ToUpperInvariant();
            string naissance = (string)parametres?.Element(Hl7 + "livingSubjectBirthTime")?.Element(Hl7 + "value")?.Attribute("value") ?? "";
            List<XElement> trouves = patients.Elements("patient").Where(p =>
                ((string)p.Attribute("nom")).ToUpperInvariant().StartsWith(famille)
                && ((string)p.Attribute("prenom")).ToUpperInvariant().StartsWith(prenom)
                && ((string)p.Attribute("naissance")).StartsWith(naissance)).ToList();
            XElement controle = new XElement(Hl7 + "controlActProcess", new XAttribute("classCode", "CACT"), new XAttribute("moodCode", "EVN"));
            foreach (XElement p in trouves)
                controle.Add(new XElement(Hl7 + "subject", new XAttribute("typeCode", "SUBJ"), new XElement(Hl7 + "registrationEvent", new XAttribute("classCode", "REG"), new XAttribute("moodCode", "EVN"),
                    new XElement(Hl7 + "subject1", new XAttribute("typeCode", "SBJ"), new XElement(Hl7 + "patient", new XAttribute("classCode", "PAT"),
                        new XElement(Hl7 + "id", new XAttribute("root", (string)p.Attribute("oid")), new XAttribute("extension", (string)p.Attribute("ins"))),
                        new XElement(Hl7 + "statusCode", new XAttribute("code", (string)p.Attribute("statut"))),
                        new XElement(Hl7 + "patientPerson", new XAttribute("classCode", "PSN"), new XAttribute("determinerCode", "INSTANCE"),
                            new XElement(Hl7 + "name", new XElement(Hl7 + "family", new XAttribute("qualifier", "BR"), (string)p.Attribute("nom")),
                                new XElement(Hl7 + "given", (string)p.Attribute("prenom")), new XElement(Hl7 + "family", (string)p.Attribute("nom"))),
                            new XElement(Hl7 + "administrativeGenderCode", new XAttribute("code", (string)p.Attribute("sexe"))),
                            new XElement(Hl7 + "birthTime", new XAttribute("value", (string)p.Attribute("naissance")))))))));
            controle.Add(new XElement(Hl7 + "queryAck", new XElement(Hl7 + "queryResponseCode", new XAttribute("code", trouves.Count == 0 ? "NF" : "OK"))));
            return Message("PRPA_IN201306UV02", Entete("PRPA_IN201306UV02", r.Corps).Elements(), Accuse("AA", r.Corps), controle);
        }

        /// <summary>
        /// The professional's authorisation on the record of the assertion's patient: added (as
        /// treating doctor when the role is given) or withdrawn.
        /// </summary>
        XElement Autoriser(RequeteSoap r)
        {
            string ins;
            r.Attributs.TryGetValue("urn:oasis:names:tc:xacml:2.0:resource:resource-id", out ins);
            ins = Ins(ins);
            string action = (string)r.Corps.Elements().FirstOrDefault(e => e.Name.LocalName == "action");
            string role = (string)r.Corps.Elements().FirstOrDefault(e => e.Name.LocalName == "role");
            string statut = "DMPOk", contexte = "";
            if (Patient(ins) == null)
            {
                statut = "DMPPatientNotFound";
                contexte = "Aucun DMP pour le patient " + ins;
            }
            else
            {
                XElement a = Autorisation(r.Professionnel, ins);
                if (action == "SUPPRESSION")
                {
                    if (a == null) { statut = "DMPAuthorizationNotFound"; contexte = "Aucune autorisation à retirer"; }
                    else if (role == "MEDECIN_TRAITANT") a.SetAttributeValue("medecinTraitant", false);
                    else a.Remove();
                }
                else
                {
                    if (a == null)
                        autorisations.Add(a = new XElement("autorisation", new XAttribute("professionnel", r.Professionnel), new XAttribute("ins", ins), new XAttribute("medecinTraitant", false)));
                    if (role == "MEDECIN_TRAITANT") a.SetAttributeValue("medecinTraitant", true);
                }
                Enregistrer();
            }
            return new XElement(Hab + "setAuthorizationResponse", new XElement(Hab + "return", new XElement(Hab + "status", statut), new XElement(Hab + "context", contexte)));
        }

        // ------------------------------------------------------------------------ registry

        static XElement Reponse(string[] erreur)
        {
            XElement reponse = new XElement(Rs + "RegistryResponse", new XAttribute(XNamespace.Xmlns + "rs", Rs),
                new XAttribute("status", "urn:oasis:names:tc:ebxml-regrep:ResponseStatusType:" + (erreur == null ? "Success" : "Failure")));
            if (erreur != null)
                reponse.Add(new XElement(Rs + "RegistryErrorList", new XElement(Rs + "RegistryError", new XAttribute("errorCode", erreur[0]), new XAttribute("codeContext", erreur[1]),
                    new XAttribute("severity", "urn:oasis:names:tc:ebxml-regrep:ErrorSeverityType:Error"), new XAttribute("location", ""), erreur[1])));
            return reponse;
        }

        static string Identifiant(XElement objet, string schema)
        {
            return (string)objet.Elements(Rim + "ExternalIdentifier").FirstOrDefault(e => (string)e.Attribute("identificationScheme") == schema)?.Attribute("value");
        }

        static string Slot(XElement objet, string nom)
        {
            return (string)objet.Elements(Rim + "Slot").FirstOrDefault(s => (string)s.Attribute("name") == nom)?.Descendants(Rim + "Value").FirstOrDefault();
        }

        static void FixerSlot(XElement objet, string nom, string valeur)
        {
            objet.Elements(Rim + "Slot").Where(s => (string)s.Attribute("name") == nom).Remove();
            XElement slot = new XElement(Rim + "Slot", new XAttribute("name", nom), new XElement(Rim + "ValueList", new XElement(Rim + "Value", valeur)));
            XElement premier = objet.Elements(Rim + "Slot").FirstOrDefault();
            if (premier != null) premier.AddBeforeSelf(slot); else objet.AddFirst(slot);
        }

        /// <summary>The patient an object belongs to: its own patient id, or that of the objects an association links.</summary>
        string InsObjet(XElement o)
        {
            string id = Identifiant(o, SchemaPatientDocument) ?? Identifiant(o, SchemaPatientLot);
            if (id != null) return Ins(id);
            foreach (string lien in new[] { (string)o.Attribute("sourceObject"), (string)o.Attribute("targetObject") })
            {
                XElement autre = registre.Elements().FirstOrDefault(x => (string)x.Attribute("id") == lien);
                if (autre != null && autre.Name.LocalName != "Association") return InsObjet(autre);
            }
            return null;
        }

        /// <summary>Null when the professional may work on this patient's record, else the error.</summary>
        string[] Acces(RequeteSoap r, string ins)
        {
            XElement p = Patient(ins);
            if (p == null || (string)p.Attribute("statut") != "active")
                return new[] { "DMPPatientNotFound", "Aucun DMP actif pour le patient " + ins };
            if (Autorisation(r.Professionnel, ins) == null)
                return new[] { "DMPAuthorizationNotFound", "Le professionnel " + r.Professionnel + " n'est pas autorisé sur le DMP de ce patient" };
            return null;
        }

        /// <summary>Gives the symbolic ids of a submission urn:uuid ids, in every reference to them.</summary>
        static void NommerObjets(List<XElement> objets)
        {
            var noms = new Dictionary<string, string>();
            foreach (XElement e in objets.SelectMany(o => o.DescendantsAndSelf()))
            {
                string id = (string)e.Attribute("id");
                if (id != null && !id.StartsWith("urn:uuid:") && !noms.ContainsKey(id))
                    noms[id] = "urn:uuid:" + Guid.NewGuid();
            }
            foreach (XAttribute a in objets.SelectMany(o => o.DescendantsAndSelf()).Attributes())
                if (new[] { "id", "lid", "registryObject", "classifiedObject", "sourceObject", "targetObject" }.Contains(a.Name.LocalName) && noms.ContainsKey(a.Value))
                    a.Value = noms[a.Value];
        }

        /// <summary>
        /// A submission (ITI-41): its documents are kept by unique id, its entries gain their hash, size
        /// and repository, a replaced entry (RPLC) becomes deprecated.
        /// </summary>
        string[] Deposer(RequeteSoap r)
        {
            List<XElement> objets = r.Corps.Descendants(Rim + "RegistryObjectList").Elements().Select(o => new XElement(o)).ToList();
            var contenus = r.Corps.Elements(Xds + "Document").ToDictionary(d => (string)d.Attribute("id"), d => Convert.FromBase64String(d.Value.Trim()));
            // Only the first patient id found across the submitted objects is used for the access
            // check, and the other objects' patient ids are never compared with it. An IHE XDS.b
            // registry rejects a submission whose entries name different patients
            // (XDSPatientIdDoesNotMatch), but this stub accepts it and stores every object.
            string ins = objets.Select(o => Identifiant(o, SchemaPatientDocument) ?? Identifiant(o, SchemaPatientLot)).FirstOrDefault(i => i != null);
            string[] erreur = Acces(r, Ins(ins));
            if (erreur != null) return erreur;
            foreach (XElement doc in objets.Where(o => o.Name == Rim + "ExtrinsicObject"))
            {
                byte[] contenu;
                if (!contenus.TryGetValue((string)doc.Attribute("id"), out contenu))
                    return new[] { "XDSMissingDocument", "Pas de document pour l'entrée " + (string)doc.Attribute("id") };
                string idUnique = Identifiant(doc, SchemaIdUniqueDocument);
                if (registre.Elements(Rim + "ExtrinsicObject").Any(d => Identifiant(d, SchemaIdUniqueDocument) == idUnique))
                    return new[] { "XDSDuplicateUniqueIdInRegistry", "Identifiant unique déjà présent : " + idUnique };
                using (SHA1 sha = SHA1.Create())
                    FixerSlot(doc, "hash", BitConverter.ToString(sha.ComputeHash(contenu)).Replace("-", ""));
                FixerSlot(doc, "size", contenu.Length.ToString());
                FixerSlot(doc, "repositoryUniqueId", IdEntrepot);
                File.WriteAllBytes(Path.Combine(dossier, "documents", Fichier(idUnique)), contenu);
            }
            NommerObjets(objets);
            foreach (XElement o in objets)
            {
                o.SetAttributeValue("status", Approuve);
                if (o.Attribute("lid") == null) o.SetAttributeValue("lid", (string)o.Attribute("id"));
                if (o.Name == Rim + "Association" && ((string)o.Attribute("associationType")).EndsWith(":RPLC"))
                    foreach (XElement remplace in registre.Elements(Rim + "ExtrinsicObject").Where(d => (string)d.Attribute("id") == (string)o.Attribute("targetObject")))
                        remplace.SetAttributeValue("status", Obsolete);
            }
            registre.Add(objets);
            Enregistrer();
            return null;
        }

        static string Fichier(string idUnique)
        {
            return string.Concat((idUnique ?? "").Select(c => char.IsLetterOrDigit(c) || c == '.' || c == '-' ? c : '_'));
        }

        /// <summary>
        /// A metadata update (ITI-57): a status change (UpdateAvailabilityStatus, from the status it
        /// names) or a new version of an entry (same lid: the former version becomes deprecated).
        /// </summary>
        string[] MettreAJour(RequeteSoap r)
        {
            List<XElement> objets = r.Corps.Descendants(Rim + "RegistryObjectList").Elements().Select(o => new XElement(o)).ToList();
            foreach (XElement lien in objets.Where(o => o.Name == Rim + "Association" && ((string)o.Attribute("associationType")).EndsWith(":UpdateAvailabilityStatus")))
            {
                string cible = (string)lien.Attribute("targetObject");
                XElement objet = registre.Elements().LastOrDefault(o => (string)o.Attribute("lid") == cible || (string)o.Attribute("id") == cible);
                if (objet == null) return new[] { "XDSUnknownEntry", "Entrée inconnue : " + cible };
                string[] erreur = Acces(r, InsObjet(objet));
                if (erreur != null) return erreur;
                if ((string)objet.Attribute("status") != Slot(lien, "OriginalStatus"))
                    return new[] { "XDSMetadataUpdateError", "Le statut de l'entrée n'est pas " + Slot(lien, "OriginalStatus") };
                objet.SetAttributeValue("status", Slot(lien, "NewStatus"));
            }
            List<XElement> nouvelles = objets.Where(o => o.Name == Rim + "ExtrinsicObject").ToList();
            foreach (XElement nouvelle in nouvelles)
            {
                string lid = (string)nouvelle.Attribute("lid");
                XElement ancienne = registre.Elements(Rim + "ExtrinsicObject").LastOrDefault(o => (string)o.Attribute("lid") == lid && (string)o.Attribute("status") != Obsolete);
                if (ancienne == null) return new[] { "XDSUnknownEntry", "Pas de version en cours pour l'entrée " + lid };
                string[] erreur = Acces(r, InsObjet(ancienne));
                if (erreur != null) return erreur;
                foreach (string s in new[] { "hash", "size", "repositoryUniqueId" })
                    FixerSlot(nouvelle, s, Slot(ancienne, s));
                int version;
                int.TryParse((string)ancienne.Element(Rim + "VersionInfo")?.Attribute("versionName"), out version);
                nouvelle.Elements(Rim + "VersionInfo").Remove();
                nouvelle.Add(new XElement(Rim + "VersionInfo", new XAttribute("versionName", Math.Max(version, 1) + 1)));
                if (nouvelle.Attribute("status") == null) nouvelle.SetAttributeValue("status", Approuve);
                ancienne.SetAttributeValue("status", Obsolete);
            }
            if (nouvelles.Count > 0)
            {
                NommerObjets(objets);
                foreach (XElement o in objets.Where(o => o.Name.LocalName != "ExtrinsicObject"))
                {
                    o.SetAttributeValue("status", Approuve);
                    if (o.Attribute("lid") == null) o.SetAttributeValue("lid", (string)o.Attribute("id"));
                }
                registre.Add(objets.Where(o => !((string)o.Attribute("associationType") ?? "").EndsWith(":UpdateAvailabilityStatus")));
            }
            Enregistrer();
            return null;
        }

        /// <summary>The values of a stored query's parameter: ('a','b') gives a and b.</summary>
        static List<string> Valeurs(XElement requete, string nom)
        {
            XElement slot = requete.Descendants(Rim + "Slot").FirstOrDefault(s => (string)s.Attribute("name") == nom);
            if (slot == null) return null;
            return slot.Descendants(Rim + "Value").SelectMany(v => v.Value.Trim().TrimStart('(').TrimEnd(')').Split(','))
                .Select(v => v.Trim().Trim('\'')).Where(v => v.Length > 0).ToList();
        }

        static IEnumerable<string> Codes(XElement objet, string schema)
        {
            return objet.Elements(Rim + "Classification").Where(c => (string)c.Attribute("classificationScheme") == schema).Select(c => (string)c.Attribute("nodeRepresentation"));
        }

        /// <summary>
        /// The registry's stored queries (ITI-18) that the DMP services run: FindDocuments,
        /// FindSubmissionSets, GetSubmissionSetAndContents, GetAssociations and GetDocuments.
        /// </summary>
        XElement Rechercher(RequeteSoap r)
        {
            XElement requete = r.Corps;
            string idRequete = (string)requete.Descendants(Rim + "AdhocQuery").First().Attribute("id");
            List<string> statuts = Valeurs(requete, "$XDSDocumentEntryStatus") ?? Valeurs(requete, "$XDSSubmissionSetStatus");
            string patient = (Valeurs(requete, "$XDSDocumentEntryPatientId") ?? Valeurs(requete, "$XDSSubmissionSetPatientId"))?.FirstOrDefault();
            IEnumerable<XElement> trouves;
            switch (idRequete)
            {
                case "urn:uuid:14d4debf-8f97-4251-9a74-a90016b0af0d":
                    {
                        // FindDocuments here filters only on patient, status, type code,
                        // confidentiality code, service start "from" and service stop "to". IHE's
                        // FindDocuments also defines class, format, practice setting, facility
                        // type, event code, creation time and author parameters, among others.
                        // This stub ignores all of those, so such a query can return entries a
                        // registry would leave out.
                        List<string> types = Valeurs(requete, "$XDSDocumentEntryTypeCode")?.Select(t => t.Split('^')[0]).ToList();
                        List<string> confidentialite = Valeurs(requete, "$XDSDocumentEntry.confidentialityCode");
                        string debut = Valeurs(requete, "$XDSDocumentEntryServiceStartTimeFrom")?.FirstOrDefault();
                        string fin = Valeurs(requete, "$XDSDocumentEntryServiceStopTimeTo")?.FirstOrDefault();
                        trouves = registre.Elements(Rim + "ExtrinsicObject").Where(d => Ins(Identifiant(d, SchemaPatientDocument)) == Ins(patient)
                            && (types == null || Codes(d, SchemaTypeDocument).Any(types.Contains))
                            && (confidentialite == null || Codes(d, SchemaConfidentialite).Any(confidentialite.Contains))
                            && (debut == null || string.Compare(Slot(d, "serviceStartTime") ?? "", debut) >= 0)
                            && (fin == null || string.Compare(Slot(d, "serviceStopTime") ?? "", fin) <= 0));
                        break;
                    }
                case "urn:uuid:f26abbcb-ac74-4422-8a30-edb644bbc1a9":
                    {
                        string debut = Valeurs(requete, "$XDSSubmissionSetSubmissionTimeFrom")?.FirstOrDefault();
                        string fin = Valeurs(requete, "$XDSSubmissionSetSubmissionTimeTo")?.FirstOrDefault();
                        trouves = registre.Elements(Rim + "RegistryPackage").Where(l => Ins(Identifiant(l, SchemaPatientLot)) == Ins(patient)
                            && (debut == null || string.Compare(Slot(l, "submissionTime") ?? "", debut) >= 0)
                            && (fin == null || string.Compare(Slot(l, "submissionTime") ?? "", fin) <= 0));
                        break;
                    }
                case "urn:uuid:e8e3cb2c-e39c-46b9-99e4-c12f57260b83":
                    {
                        // Only $XDSSubmissionSetEntryUUID is read here. IHE's
                        // GetSubmissionSetAndContents also accepts $XDSSubmissionSetUniqueId
                        // instead. In this stub a query naming only the unique id leaves lot null,
                        // matches no association and no object id, and returns an empty list with
                        // Success.
                        string lot = Valeurs(requete, "$XDSSubmissionSetEntryUUID")?.FirstOrDefault();
                        List<XElement> liens = registre.Elements(Rim + "Association").Where(a => (string)a.Attribute("sourceObject") == lot).ToList();
                        trouves = registre.Elements().Where(o => (string)o.Attribute("id") == lot || liens.Contains(o)
                            || liens.Any(a => (string)a.Attribute("targetObject") == (string)o.Attribute("id")));
                        break;
                    }
                case "urn:uuid:a7ae438b-4bc2-4642-93e9-be891f7bb155":
                    {
                        List<string> ids = Valeurs(requete, "$uuid") ?? new List<string>();
                        trouves = registre.Elements(Rim + "Association").Where(a => ids.Contains((string)a.Attribute("sourceObject")) || ids.Contains((string)a.Attribute("targetObject")));
                        break;
                    }
                case "urn:uuid:5c4f972b-d56b-40ac-a5fc-c8ca9b40b9d4":
                    {
                        List<string> uuids = Valeurs(requete, "$XDSDocumentEntryEntryUUID");
                        List<string> uniques = Valeurs(requete, "$XDSDocumentEntryUniqueId");
                        trouves = registre.Elements(Rim + "ExtrinsicObject").Where(d => (uuids != null && uuids.Contains((string)d.Attribute("id")))
                            || (uniques != null && uniques.Contains(Identifiant(d, SchemaIdUniqueDocument))));
                        break;
                    }
                default:
                    return Resultat(new[] { "XDSUnknownStoredQuery", "Requête inconnue : " + idRequete }, null, null);
            }
            List<XElement> liste = trouves.Where(o => statuts == null || statuts.Count == 0 || o.Name.LocalName == "Association" || statuts.Contains((string)o.Attribute("status"))).ToList();
            foreach (string ins in (patient != null ? new[] { Ins(patient) } : liste.Select(InsObjet)).Distinct())
            {
                string[] erreur = Acces(r, ins);
                if (erreur != null) return Resultat(erreur, null, null);
            }
            string type = (string)requete.Element(Query + "ResponseOption")?.Attribute("returnType");
            return Resultat(null, liste, type);
        }

        static XElement Resultat(string[] erreur, List<XElement> objets, string type)
        {
            XElement reponse = Reponse(erreur);
            reponse.Name = Query + "AdhocQueryResponse";
            reponse.Add(new XAttribute(XNamespace.Xmlns + "query", Query), new XAttribute(XNamespace.Xmlns + "rim", Rim));
            reponse.SetAttributeValue("totalResultCount", objets == null ? 0 : objets.Count);
            if (objets != null)
                reponse.Add(new XElement(Rim + "RegistryObjectList", type == "ObjectRef"
                    ? objets.Select(o => new XElement(Rim + "ObjectRef", new XAttribute("id", (string)o.Attribute("id"))))
                    : objets.Select(o => new XElement(o))));
            return reponse;
        }

        /// <summary>The documents asked by unique id (ITI-43), as kept by the submission.</summary>
        XElement Recuperer(RequeteSoap r)
        {
            XElement reponse = new XElement(Xds + "RetrieveDocumentSetResponse", new XAttribute(XNamespace.Xmlns + "xds", Xds));
            List<XElement> documents = new List<XElement>();
            string[] erreur = null;
            // The first request that fails stops the loop, and the response then carries the
            // Failure status with no document, even for the requests answered before it. IHE
            // ITI-43 lets a repository return PartialSuccess together with the documents it did
            // find, which this stub never does.
            foreach (XElement demande in r.Corps.Elements(Xds + "DocumentRequest"))
            {
                string entrepot = (string)demande.Element(Xds + "RepositoryUniqueId");
                string idUnique = (string)demande.Element(Xds + "DocumentUniqueId");
                XElement entree = registre.Elements(Rim + "ExtrinsicObject").FirstOrDefault(d => Identifiant(d, SchemaIdUniqueDocument) == idUnique);
                if (entrepot != IdEntrepot)
                    erreur = new[] { "XDSUnknownRepositoryId", "Entrepôt inconnu : " + entrepot };
                else if (entree == null)
                    erreur = new[] { "XDSMissingDocument", "Document inconnu : " + idUnique };
                else
                    erreur = Acces(r, InsObjet(entree));
                if (erreur != null) break;
                documents.Add(new XElement(Xds + "DocumentResponse", new XElement(Xds + "RepositoryUniqueId", entrepot), new XElement(Xds + "DocumentUniqueId", idUnique),
                    new XElement(Xds + "mimeType", (string)entree.Attribute("mimeType")),
                    new XElement(Xds + "Document", Convert.ToBase64String(File.ReadAllBytes(Path.Combine(dossier, "documents", Fichier(idUnique)))))));
            }
            reponse.Add(Reponse(erreur));
            if (erreur == null) reponse.Add(documents);
            return reponse;
        }
    }
}
