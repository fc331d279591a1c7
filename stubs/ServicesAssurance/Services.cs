// The operations of the insurer's online services stand-in (see Serveur.cs), answered from the data file: each
// finds the beneficiary that its request names and answers what it asks about them.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Linq;
using Teleservices;
using Teleservices.ServiceAUTH_APCV;
using Teleservices.ServiceHR;
using Sign = Teleservices.ServiceSignAPCV;

namespace ServicesAssurance
{
    /// <summary>
    /// Answers each request from the loaded data file. The constructor loads the known CPS
    /// certificates and fills Operations, keyed by request type, with handlers that cast the
    /// request and receive the signing card's subject. Several handlers first find the beneficiary
    /// through Beneficiaire, which throws a Refus with code SIRAM_80 when nothing matches. They
    /// then build the answer, often as XElement trees that Contenu turns into open content. State
    /// lives only in this instance: the Vitale application contexts, the declaration counter,
    /// attending doctors declared into the loaded document, and an RSA signing key made anew for
    /// each instance.
    /// </summary>
    public class Services
    {
        public readonly List<X509Certificate2> CertificatsCps = new List<X509Certificate2>();
        public readonly Dictionary<Type, Func<object, string, object>> Operations = new Dictionary<Type, Func<object, string, object>>();
        readonly XDocument donnees;
        // The Vitale card application's contexts opened by authentication: by identifier, and the last one of
        // each CPS card (what restitution gives back).
        readonly Dictionary<string, ContexteApCV> contextes = new Dictionary<string, ContexteApCV>();
        readonly Dictionary<string, ContexteApCV> derniersContextes = new Dictionary<string, ContexteApCV>();
        // The key that signs the invoices of the Vitale card application.
        readonly RSA cleSignature = RSA.Create();
        const int facturesParContexte = 50;

        class ContexteApCV
        {
            public string Identifiant;
            public DateTime Fin;
            public XElement Beneficiaire;
            public int Factures;
        }

        public Services(XDocument donnees, string dossier)
        {
            this.donnees = donnees;
            foreach (XElement cps in donnees.Root.Elements("cps"))
                CertificatsCps.Add(new X509Certificate2(Path.Combine(dossier, (string)cps.Attribute("certificat"))));
            Operation<ConsulterHistoriqueRequest>((r, cps) => ConsulterHistorique(r));
            Operation<acquerirLesDroitsRequest>((r, cps) => AcquerirLesDroits(r));
            Operation<Teleservices.ServiceICIR.rechercherInsAvecCarteVitale>((r, cps) => RechercherInsAvecCarteVitale(r));
            Operation<Teleservices.ServiceICIR.rechercherInsAvecTraitsIdentite>((r, cps) => RechercherInsAvecTraitsIdentite(r));
            Operation<Teleservices.ServiceIDIR.verifierInsAvecTraitsIdentite>((r, cps) => VerifierInsAvecTraitsIdentite(r));
            Operation<Teleservices.ServicePublic.DMTService.InfoMTRequest>((r, cps) => LireMT(r));
            Operation<Teleservices.ServiceDMT.TeledeclarerMTRequest>((r, cps) => TeledeclarerMT(r));
            Operation<authentifierUtilisateurProximiteRequest>(AuthentifierUtilisateurProximite);
            Operation<restituerContexteApCVRequest>(RestituerContexteApCV);
            Operation<detruireContexteApCVRequest>((r, cps) => DetruireContexteApCV(r));
            Operation<Sign.signerVitaleRequest>((r, cps) => SignerVitale(r));
        }

        void Operation<T>(Func<T, string, object> traiter)
        {
            Operations[typeof(T)] = (requete, cps) => traiter((T)requete, cps);
        }

        // ---- the data ----

        static string Chiffres(string texte)
        {
            return new string((texte ?? "").Where(char.IsDigit).ToArray());
        }

        /// <summary>
        /// The beneficiary of the insured nirAssure: the one whose certified NIR is nir when given, else the
        /// one born on naissance (any date form, year first) with that rank. None: the insured is unknown.
        /// </summary>
        XElement Beneficiaire(string nirAssure, string nir, string naissance, string rang)
        {
            XElement assure = donnees.Root.Elements("assure").FirstOrDefault(a => (string)a.Attribute("nir") == nirAssure);
            IEnumerable<XElement> beneficiaires = assure == null ? Enumerable.Empty<XElement>() : assure.Elements("beneficiaire");
            XElement trouve = !string.IsNullOrEmpty(nir)
                ? beneficiaires.FirstOrDefault(b => (string)b.Attribute("nir") == nir)
                : beneficiaires.FirstOrDefault(b => Chiffres((string)b.Attribute("naissance")) == Chiffres(naissance).PadRight(8).Substring(0, 8)
                                                   && (string.IsNullOrEmpty(rang) || (string)b.Attribute("rang") == rang));
            if (trouve == null)
                throw new Refus("SIRAM_80", "Pas d'assuré social trouvé pour le NIR fourni");
            return trouve;
        }

        static XElement Assure(XElement beneficiaire) { return beneficiaire.Parent; }

        static string Attribut(XElement element, string nom) { return (string)element.Attribute(nom) ?? ""; }

        static DateTime Date(XElement element, string nom)
        {
            return DateTime.ParseExact((string)element.Attribute(nom), "yyyy-MM-dd", CultureInfo.InvariantCulture);
        }

        /// <summary>The children of an element built here, as the XmlElement[] of a proxy's open content.</summary>
        static XmlElement[] Contenu(XElement parent)
        {
            var document = new XmlDocument();
            document.Load(parent.CreateReader());
            return document.DocumentElement.ChildNodes.OfType<XmlElement>().ToArray();
        }

        // ---- HR: the reimbursement history ----

        object ConsulterHistorique(ConsulterHistoriqueRequest requete)
        {
            type_consulterHR demande = requete.ConsulterHistorique;
            type_identite identite = demande.donneesVitale.beneficiaire.identite;
            XElement beneficiaire = Beneficiaire(demande.donneesVitale.contratAMO.matriculeAssure.Value,
                identite.NIRcertifie == null ? null : identite.NIRcertifie.Value, identite.dateNaissance.Value, identite.dateNaissance.rang);
            RequetePersonneSujetCertificat certificat = demande.RequetePersonne.Sujet.Certificat;
            var natures = certificat.Objet == null ? new string[0] : certificat.Objet.Select(o => o.Code).ToArray();
            var contextesMA = new List<CURMEDContexteMA>();
            foreach (XElement soin in beneficiaire.Elements("soin"))
            {
                DateTime date = DateTime.Today.AddDays(-(int)soin.Attribute("avant"));
                if (date < certificat.Validite.Debut.Date || date > certificat.Validite.Fin.Date || !natures.Contains(Attribut(soin, "nature")))
                    continue;
                var prestation = new CURMEDContexteMAExecutionPrestationFacturee
                {
                    Date = date, DateSpecified = true,
                    Risque = new Simple_Code { Value = Attribut(soin, "risque") },
                    Nature = new CURMEDContexteMAExecutionPrestationFactureeNature { Code = Attribut(soin, "code"), Libelle = Attribut(soin, "libelle") },
                };
                if (soin.Attribute("coefficient") != null)
                {
                    prestation.Coefficient = decimal.Parse((string)soin.Attribute("coefficient"), CultureInfo.InvariantCulture);
                    prestation.CoefficientSpecified = true;
                }
                if (soin.Attribute("dci") != null)
                    prestation.DetailDePrestation = new[] { new CURMEDContexteMAExecutionPrestationFactureeDetailDePrestation
                    {
                        Quantite = decimal.Parse((string)soin.Attribute("quantite"), CultureInfo.InvariantCulture),
                        Delivre = new[]
                        {
                            new CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre { L = "CIP", Code = Attribut(soin, "code"), Libelle = Attribut(soin, "libelle") },
                            new CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre { L = "DCI", Libelle = Attribut(soin, "dci") },
                        },
                    } };
                contextesMA.Add(new CURMEDContexteMA
                {
                    Nature = new Simple_Code { Value = Attribut(soin, "nature") },
                    Execution = new[] { new CURMEDContexteMAExecution
                    {
                        PrestationFacturee = new[] { prestation },
                        Executant = new CURMEDContexteMAExecutionExecutant { AttributProf = new CURMEDContexteMAExecutionExecutantAttributProf { Libelle = Attribut(soin, "executant") } },
                    } },
                });
            }
            var curmed = new CURMED { Date = DateTime.Today, Fonction = demande.RequetePersonne.Fonction, ContexteMA = contextesMA.Count == 0 ? null : contextesMA.ToArray() };
            // a history held only in part: from a start date on, with no end, and the reason (Q)
            XElement completude = beneficiaire.Element("completude");
            if (completude != null)
                curmed.Completude = new[] { new CURMEDCompletude { Debut = DateTime.Today.AddDays(-(int)completude.Attribute("avant")), DebutSpecified = true, Q = Attribut(completude, "q") } };
            return new ConsulterHistoriqueResponse { ConsulterHistoriqueResponse1 = new type_consulterHRResponse { CURMED = curmed } };
        }

        // ---- ADRi: the rights of a beneficiary on the reference date ----

        object AcquerirLesDroits(acquerirLesDroitsRequest requete)
        {
            BeneficiaireDeSoins_SE_REQ_ADR demande = requete.Requete.BeneficiaireDeSoins;
            XElement beneficiaire = Beneficiaire(demande.Assure.NIRassure.Num, demande.NIRcertifie == null ? null : demande.NIRcertifie.Num,
                demande.DatedeNaissance, demande.SituationAdministrativeAMO == null ? null : demande.SituationAdministrativeAMO.RangdeNaissance);
            XElement assure = Assure(beneficiaire);
            XNamespace ns = "urn:ir:se_info_adr";
            var reponse = new XElement(ns + "Reponse",
                new XElement(ns + "DatedelaReponse", DateTime.Today.ToString("yyyy-MM-dd")),
                new XElement(ns + "BeneficiaireDeSoins",
                    new XElement(ns + "NomdeFamille", Attribut(beneficiaire, "nom")),
                    new XElement(ns + "Prenom", Attribut(beneficiaire, "prenom")),
                    new XElement(ns + "AdresseLigne4", Attribut(beneficiaire, "rue")),
                    new XElement(ns + "AdresseLigne6", Attribut(beneficiaire, "commune")),
                    new XElement(ns + "DatedeNaissance", Attribut(beneficiaire, "naissance")),
                    new XElement(ns + "NIRcertifie", new XElement(ns + "Num", Attribut(beneficiaire, "nir")), new XElement(ns + "Cle", Attribut(beneficiaire, "cle"))),
                    new XElement(ns + "SituationAdministrativeAMO",
                        new XElement(ns + "RangdeNaissance", Attribut(beneficiaire, "rang")),
                        new XElement(ns + "CodeQualite", Attribut(beneficiaire, "qualite")),
                        // 1: no attending doctor declared
                        new XElement(ns + "CodeExistenceDeclarationdeMTT", beneficiaire.Element("medecinTraitant") == null ? "1" : "0")),
                    new XElement(ns + "Assure",
                        new XElement(ns + "NIRassure", new XElement(ns + "Num", Attribut(assure, "nir")), new XElement(ns + "Cle", Attribut(assure, "cle"))),
                        new XElement(ns + "OrganismeAMO",
                            new XElement(ns + "CodeRegime", Attribut(assure, "regime")),
                            new XElement(ns + "CodeCaisseGestionnaire", Attribut(assure, "caisse")),
                            new XElement(ns + "CodeCentreGestionnaire", Attribut(assure, "centre")))),
                    beneficiaire.Elements("droits").Select(d => new XElement(ns + "PeriodesDroitsAMO",
                        new XElement(ns + "DatedeDebutdeDroitsAMO", Attribut(d, "debut")),
                        new XElement(ns + "DatedeFindeDroitsAMO", Attribut(d, "fin")))),
                    beneficiaire.Elements("couverture").Select(c => new XElement(ns + "PeriodesdeCodeCouverture",
                        new XElement(ns + "CodeALD", Attribut(c, "ald")),
                        new XElement(ns + "CodeSituation", Attribut(c, "situation")),
                        new XElement(ns + "DatedeDebutdeCouverture", Attribut(c, "debut")),
                        new XElement(ns + "DatedeFindeCouverture", Attribut(c, "fin"))))));
            return new acquerirLesDroitsResponse { Reponse = new Reponse_SE_INFO_ADR { Any = Contenu(reponse) } };
        }

        // ---- INSi: the INS and the reference identity traits ----

        static XElement Resultat(string code, string libelle, XElement beneficiaire)
        {
            XNamespace ns = "http://www.cnamts.fr/INSiResultat";
            var resultat = new XElement("r", new XElement(ns + "CR", new XElement(ns + "CodeCR", code), new XElement(ns + "LibelleCR", libelle)));
            if (beneficiaire != null)
                resultat.Add(new XElement(ns + "INDIVIDU",
                    new XElement(ns + "INSACTIF",
                        new XElement(ns + "IdIndividu", new XElement(ns + "NumIdentifiant", Attribut(beneficiaire, "nir")), new XElement(ns + "Cle", Attribut(beneficiaire, "cle"))),
                        new XElement(ns + "OID", Attribut(beneficiaire, "oid"))),
                    new XElement(ns + "TIQ",
                        new XElement(ns + "NomNaissance", Attribut(beneficiaire, "nom")),
                        new XElement(ns + "Prenom", Attribut(beneficiaire, "prenom")),
                        new XElement(ns + "ListePrenom", Attribut(beneficiaire, "prenoms")),
                        new XElement(ns + "Sexe", Attribut(beneficiaire, "sexe")),
                        new XElement(ns + "DateNaissance", Attribut(beneficiaire, "naissance")),
                        new XElement(ns + "LieuNaissance", Attribut(beneficiaire, "lieuNaissance")))));
            return resultat;
        }

        object RechercherInsAvecCarteVitale(Teleservices.ServiceICIR.rechercherInsAvecCarteVitale requete)
        {
            Teleservices.ServiceICIR.Beneficiaire demande = requete.RECVITALE;
            XElement beneficiaire = Beneficiaire(demande.MatriculeOD.NumIdentifiant,
                demande.MatriculeIndividu == null ? null : demande.MatriculeIndividu.NumIdentifiant, demande.DateNaissance, demande.RangNaissance);
            bool memeNom = string.IsNullOrEmpty(demande.NomNaissance) || string.Equals(demande.NomNaissance, Attribut(beneficiaire, "nom"), StringComparison.OrdinalIgnoreCase);
            XElement resultat = memeNom ? Resultat("00", "OK", beneficiaire) : Resultat("01", "Aucune identité trouvée", null);
            return new Teleservices.ServiceICIR.rechercherInsAvecCarteVitaleResponse { RESULTAT = new Teleservices.ServiceICIR.Resultat { Any = Contenu(resultat) } };
        }

        /// <summary>The beneficiaries whose reference traits are those given (the birthplace only when given).</summary>
        IEnumerable<XElement> ParTraits(string nom, string prenoms, string sexe, string naissance, string lieu)
        {
            var prenomsDemandes = (prenoms ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            return donnees.Root.Descendants("beneficiaire").Where(b =>
                string.Equals(Attribut(b, "nom"), nom, StringComparison.OrdinalIgnoreCase)
                && prenomsDemandes.All(p => Attribut(b, "prenoms").Split(' ').Contains(p, StringComparer.OrdinalIgnoreCase))
                && Attribut(b, "sexe") == sexe
                && Chiffres(Attribut(b, "naissance")) == Chiffres(naissance)
                && (string.IsNullOrEmpty(lieu) || Attribut(b, "lieuNaissance") == lieu));
        }

        object RechercherInsAvecTraitsIdentite(Teleservices.ServiceICIR.rechercherInsAvecTraitsIdentite requete)
        {
            Teleservices.ServiceICIR.TraitsDIdentite1 traits = requete.RECSANSVITALE;
            var trouves = ParTraits(traits.NomNaissance, string.Join(" ", traits.Prenom ?? new string[0]), traits.Sexe, traits.DateNaissance, traits.LieuNaissance).ToList();
            XElement resultat = trouves.Count == 1 ? Resultat("00", "OK", trouves[0])
                : trouves.Count == 0 ? Resultat("01", "Aucune identité trouvée", null) : Resultat("02", "Plusieurs identités trouvées", null);
            return new Teleservices.ServiceICIR.rechercherInsAvecTraitsIdentiteResponse { RESULTAT = new Teleservices.ServiceICIR.Resultat { Any = Contenu(resultat) } };
        }

        object VerifierInsAvecTraitsIdentite(Teleservices.ServiceIDIR.verifierInsAvecTraitsIdentite requete)
        {
            Teleservices.ServiceIDIR.Individu individu = requete.VERIFICATION.IndividuVerifie;
            Teleservices.ServiceIDIR.TraitsDIdentite traits = individu.TraitsIdentiteIndividu;
            bool conforme = ParTraits(traits.NomNaissance, traits.ListePrenom, traits.Sexe, traits.DateNaissance, traits.LieuNaissance)
                .Any(b => Attribut(b, "nir") == individu.INSFourni.IdIndividu.NumIdentifiant && Attribut(b, "cle") == individu.INSFourni.IdIndividu.Cle);
            XNamespace ns = "http://www.cnamts.fr/INSiResultat";
            var resultat = new XElement("r", new XElement(ns + "CrUnitaire",
                new XElement(ns + "Code", conforme ? "00" : "01"),
                new XElement(ns + "Libelle", conforme ? "L'INS et les traits d'identité sont conformes" : "L'INS et les traits d'identité ne correspondent pas")));
            return new Teleservices.ServiceIDIR.verifierInsAvecTraitsIdentiteResponse { RESULTAT = new Teleservices.ServiceIDIR.Resultat { Any = Contenu(resultat) } };
        }

        // ---- IMTi, DMTi: the attending doctor, read and declared ----

        object LireMT(Teleservices.ServicePublic.DMTService.InfoMTRequest requete)
        {
            Teleservices.ServicePublic.DMTService.Beneficiaire_SI_REQMT demande = requete.SI_REQMT.BENEFICIAIRE;
            XElement beneficiaire = Beneficiaire(demande.NirOD.Num, demande.Nir == null ? null : demande.Nir.Num, demande.DateNai, demande.RangNai);
            XElement medecin = beneficiaire.Element("medecinTraitant");
            XNamespace ns = "urn:ir:si_infomt";
            var infos = new XElement("r",
                new XElement(ns + "Temps", DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")),
                new XElement(ns + "Beneficiaire",
                    new XElement(ns + "NirOD", new XElement(ns + "Num", Attribut(Assure(beneficiaire), "nir")), new XElement(ns + "Cle", Attribut(Assure(beneficiaire), "cle"))),
                    new XElement(ns + "DateNai", Attribut(beneficiaire, "naissance")),
                    new XElement(ns + "RangNai", Attribut(beneficiaire, "rang")),
                    medecin == null ? null : new XElement(ns + "IMT",
                        new XElement(ns + "Identifiant", new XAttribute("type", "RPPS"), Attribut(medecin, "rpps")),
                        new XElement(ns + "NomUsage", Attribut(medecin, "nom")),
                        new XElement(ns + "Prenom", Attribut(medecin, "prenom")),
                        new XElement(ns + "Adresse",
                            new XElement(ns + "NumeroVoie", Attribut(medecin, "numero")),
                            new XElement(ns + "NomVoie", Attribut(medecin, "voie")),
                            new XElement(ns + "CodePostal", Attribut(medecin, "codePostal")),
                            new XElement(ns + "Commune", Attribut(medecin, "commune"))))),
                // 00: attending doctor found; 10: none declared
                new XElement(ns + "Message",
                    new XElement(ns + "Code", medecin == null ? "10" : "00"),
                    new XElement(ns + "Libelle", medecin == null ? "Pas de médecin traitant déclaré" : "Médecin traitant trouvé")));
            return new Teleservices.ServicePublic.DMTService.InfoMTResponse { SI_INFOMT = new Teleservices.ServicePublic.DMTService.SI_INFOMT_SI_INFOMT { Any = Contenu(infos) } };
        }

        int declarations;

        /// <summary>The declaring doctor (the CPS of the request) becomes the beneficiary's attending doctor.</summary>
        object TeledeclarerMT(Teleservices.ServiceDMT.TeledeclarerMTRequest requete)
        {
            Teleservices.ServiceDMT.type_donnees_vitale vitale = requete.TeledeclarerMT.donneesVitale;
            Teleservices.ServiceDMT.type_identite identite = vitale.beneficiaire.identite;
            XElement beneficiaire = Beneficiaire(vitale.contratAMO.matriculeAssure.Value, identite.NIRcertifie == null ? null : identite.NIRcertifie.Value,
                identite.dateNaissance.Value, identite.dateNaissance.rang);
            Teleservices.ServiceDMT.type_porteur medecin = requete.TeledeclarerMT.donneesCPS.porteur;
            beneficiaire.SetElementValue("medecinTraitant", null);
            beneficiaire.Add(new XElement("medecinTraitant",
                new XAttribute("rpps", medecin.situationExercice.situationFacturation.identifiantFacturation.Value),
                new XAttribute("nom", medecin.nomPatronymique ?? ""), new XAttribute("prenom", medecin.prenomUsuel ?? "")));
            XElement assure = Assure(beneficiaire);
            XNamespace ns = "http://www.InterRegimes.fr/DeclarationMedecinTraitant";
            var reponse = new XElement("r", new XElement(ns + "REPMTRAIT",
                new XElement(ns + "Declaration",
                    new XElement(ns + "Organisme",
                        new XElement(ns + "GrandRegime", Attribut(assure, "regime")),
                        new XElement(ns + "Organisme", Attribut(assure, "caisse")),
                        new XElement(ns + "Nom", "CPAM " + Attribut(assure, "caisse"))),
                    new XElement(ns + "Numero", DateTime.Today.ToString("yyyyMMdd") + (++declarations).ToString("0000"))),
                new XElement(ns + "Temps", DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ"))));
            return new Teleservices.ServiceDMT.TeledeclarerMTResponse { TeledeclarerMTResponse1 = new Teleservices.ServiceDMT.type_teledeclarerMTResponse { Any = Contenu(reponse) } };
        }

        // ---- ApCV: the Vitale card application's context and invoice signature ----

        static ProfilApCVType Profil(XElement beneficiaire)
        {
            XElement assure = Assure(beneficiaire);
            XElement apcv = beneficiaire.Element("apcv");
            return new ProfilApCVType
            {
                Identification = new IdentificationProfilApCVType { numSerie = Attribut(apcv, "numSerie"), type = TypeCarteType.T },
                Utilisateur = new UtilisateurType
                {
                    IdentitePatient = new IdentitePatientType
                    {
                        INSACTIF = new IdentifiantNationalSante { IdIndividu = new Matricule { NumIdentifiant = Attribut(beneficiaire, "nir"), Cle = Attribut(beneficiaire, "cle") }, OID = Attribut(beneficiaire, "oid") },
                        TIQ = new TraitsDIdentite
                        {
                            NomNaissance = Attribut(beneficiaire, "nom"), Prenom = Attribut(beneficiaire, "prenom"), ListePrenom = Attribut(beneficiaire, "prenoms"),
                            Sexe = Attribut(beneficiaire, "sexe"), DateNaissance = Attribut(beneficiaire, "naissance"), LieuNaissance = Attribut(beneficiaire, "lieuNaissance"),
                        },
                    },
                    CarteVitaleIndividu = new CarteVitaleIndividuType
                    {
                        IdentiteAMO = new IdentiteAMOType
                        {
                            NomFamille = Attribut(beneficiaire, "nom"), Prenom = Attribut(beneficiaire, "prenom"), Qualite = "0",
                            DateNaissance = new DateNaissanceType { Value = Attribut(beneficiaire, "naissance"), rang = Attribut(beneficiaire, "rang") },
                            NIRCertifie = new NIRType { Value = Attribut(beneficiaire, "nir"), cle = Attribut(beneficiaire, "cle") },
                            ContratAMO = new ContratAMOType
                            {
                                NIRAssure = new NIRType { Value = Attribut(assure, "nir"), cle = Attribut(assure, "cle") },
                                OrganismeAMO = new OrganismeAMOType { codeRegime = Attribut(assure, "regime"), codeCaisse = Attribut(assure, "caisse"), codeCentre = Attribut(assure, "centre") },
                            },
                        },
                    },
                },
            };
        }

        static ContexteApCVRepType Rep(ContexteApCV contexte)
        {
            return new ContexteApCVRepType { Identifiant = contexte.Identifiant, DateFinValidite = contexte.Fin };
        }

        /// <summary>The QR code of the application (the request's data) opens a context for the signing CPS.</summary>
        object AuthentifierUtilisateurProximite(authentifierUtilisateurProximiteRequest requete, string cps)
        {
            string qrcode = requete.AuthentifierUtilisateurProximiteReq.Donnees;
            XElement apcv = donnees.Root.Descendants("apcv").FirstOrDefault(a => Attribut(a, "qrcode") == qrcode);
            if (apcv == null)
                throw new Refus("APCV_AUTH_01", "QR code de l'application carte Vitale inconnu");
            var contexte = new ContexteApCV { Identifiant = Guid.NewGuid().ToString(), Fin = DateTime.UtcNow.AddHours(2), Beneficiaire = apcv.Parent };
            contextes[contexte.Identifiant] = contexte;
            derniersContextes[cps] = contexte;
            return new authentifierUtilisateurProximiteResponse
            {
                AuthentifierUtilisateurProximiteRep = new AuthentifierUtilisateurProximiteRepType
                {
                    CodeStatut = CodeStatutAuthentifierUtilisateurApCVType.Item0, ContexteApCV = Rep(contexte), ProfilApCV = Profil(contexte.Beneficiaire),
                    version = "1.0", horodatage = DateTime.UtcNow, ID = "_" + Guid.NewGuid().ToString("N"),
                },
            };
        }

        /// <summary>Gives back the last context that the signing CPS opened, while it is valid.</summary>
        object RestituerContexteApCV(restituerContexteApCVRequest requete, string cps)
        {
            ContexteApCV contexte;
            var reponse = new RestituerContexteApCVRepType { version = "1.0", horodatage = DateTime.UtcNow, ID = "_" + Guid.NewGuid().ToString("N") };
            if (derniersContextes.TryGetValue(cps, out contexte) && contexte.Fin > DateTime.UtcNow && contextes.ContainsKey(contexte.Identifiant))
            {
                reponse.CodeStatut = CodeStatutRestituerContexteApCVType.Item0;
                reponse.ContexteApCV = Rep(contexte);
                reponse.ProfilApCV = Profil(contexte.Beneficiaire);
            }
            else
                reponse.CodeStatut = CodeStatutRestituerContexteApCVType.Item1;
            return new restituerContexteApCVResponse { RestituerContexteApCVRep = reponse };
        }

        object DetruireContexteApCV(detruireContexteApCVRequest requete)
        {
            bool detruit = contextes.Remove(requete.DetruireContexteApCVReq.ContexteApCV.Identifiant);
            return new detruireContexteApCVResponse
            {
                DetruireContexteApCVRep = new DetruireContexteApCVRepType
                {
                    CodeStatut = detruit ? CodeStatutDetruireContexteApCVType.Item0 : CodeStatutDetruireContexteApCVType.Item1,
                    version = "1.0", horodatage = DateTime.UtcNow, ID = "_" + Guid.NewGuid().ToString("N"),
                },
            };
        }

        /// <summary>
        /// Signs an invoice of the context's beneficiary (its FSE and DRE data): 1 when the context is not
        /// valid, 2 when the invoice is another insured's, 4 past the context's number of invoices.
        /// </summary>
        object SignerVitale(Sign.signerVitaleRequest requete)
        {
            Sign.SignerVitaleReqType demande = requete.SignerVitaleReq;
            var reponse = new Sign.SignerVitaleRepType { version = "1.0", horodatage = DateTime.UtcNow, ID = "_" + Guid.NewGuid().ToString("N") };
            ContexteApCV contexte;
            if (!contextes.TryGetValue(demande.ContexteApCV.Identifiant ?? "", out contexte) || contexte.Fin <= DateTime.UtcNow)
                reponse.CodeStatut = Sign.CodeStatutSignerVitaleType.Item1;
            else if (demande.Facture.NIRAssure == null || demande.Facture.NIRAssure.Value != Attribut(Assure(contexte.Beneficiaire), "nir"))
                reponse.CodeStatut = Sign.CodeStatutSignerVitaleType.Item2;
            else if (++contexte.Factures > facturesParContexte)
                reponse.CodeStatut = Sign.CodeStatutSignerVitaleType.Item4;
            else
            {
                reponse.CodeStatut = Sign.CodeStatutSignerVitaleType.Item0;
                reponse.SignatureFacture = new Sign.SignatureFactureType
                {
                    occurrence = contexte.Factures.ToString(),
                    SignatureFSE = demande.Facture.DonneeFSE == null ? null : cleSignature.SignData(demande.Facture.DonneeFSE, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1),
                    SignatureDRE = demande.Facture.DonneeDRE == null ? null : cleSignature.SignData(demande.Facture.DonneeDRE, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1),
                };
            }
            return new Sign.signerVitaleResponse { SignerVitaleRep = reponse };
        }
    }
}
