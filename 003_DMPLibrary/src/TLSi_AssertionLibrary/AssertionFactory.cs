/*
 * Builds, caches and reloads SAML 2.0 assertions for a professional card signed through
 * PsSignatureProvider, and for a Vitale card and APCV, each kept as an XML file under the
 * application's TLSI folder. A caller first runs initialize_assertions, which stores card
 * identifiers and resources. It then sets the generationAssertion flags, either forcing them for a
 * level 1 request or comparing each stored assertion's IssueInstant and Subject NameID with the
 * current card. The AssertionPS, AssertionVitale and AssertionAPCV getters then build and save a
 * new document only while their flag is set, and otherwise return the cached one. Vitale presence
 * is checked through a card counter read from lcc.dll, with NFCReader used when that library is
 * absent or fails.
 */
using cryptoki;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Linq;
using LordeRia;
using LordeRia.cps;
using static structures_publiques_generales;

namespace TLSi_AssertionLibrary
{
    public class AssertionFactory
    {
        /// <summary>
        /// Signature of the callback that relectureCartePs invokes with the stored card resource,
        /// the Vitale resource and a code.
        /// </summary>
        public delegate void relectureCartePsCallback(string cpsResource, string vitaleResource, string codePin);

        /// <summary>
        /// CpsStatus returns one of these, and MustRegenerateCpsAssertion acts on it.
        /// CPS_NON_PRESENTE makes that method throw, UNDEFINED and CHANGED force a new PS
        /// assertion, and ACTIVE lets the stored file be reused.
        /// </summary>
        public enum CPS_Status
        {
            CPS_UNDEFINED,
            CPS_NON_PRESENTE,
            CPS_CHANGED,
            CPS_ACTIVE
        }

        /// <summary>
        /// While true, the next AssertionPS read builds, signs and saves a new assertion and then
        /// clears this flag. It is set by the constructor, by level 1 initialization and by the
        /// staleness checks.
        /// </summary>
        private bool generationAssertionPS;

        private bool generationAssertionVitale;

        private bool generationAssertionAPCV;

        /// <summary>
        /// Default PS lifetime in seconds, copied into ValiditeAssertionPS. An assertion issued at
        /// 10:00 UTC is stale after 11:00 UTC.
        /// </summary>
        private static double DELAI_VALIDITE_ASSERTION_PS = 3600.0;

        /// <summary>
        /// Default lifetime of 1200 seconds (20 minutes), used for both Vitale and APCV assertions.
        /// </summary>
        private static double DELAI_VALIDITE_ASSERTION_VITALE = 1200.0;

        /// <summary>
        /// Static, so shared by every instance and not set in this class. The UTC value is the
        /// issue time passed to every build, and this local value is copied into tempsAssertionPS
        /// after a PS build.
        /// </summary>
        public static DateTime tempsGenerationAdr;

        public static DateTime tempsGenerationAdrUTC;

        private DateTime tempsAssertionPS;

        private DateTime tempsAssertionVitale;

        private PsSignatureProvider psSignProv;

        private XDocument assertion;

        private XDocument assertionVitale;

        private XDocument assertionAPCV;

        private bool utilise_une_assertion_vitale;

        /// <summary>
        /// Counter captured by initialize_assertions. TestCarteVitale_Standard compares it with a
        /// fresh read to detect that the card was read again; 0 disables the comparison.
        /// </summary>
        private int compteur_carte_vitale;

        private string cps_id;

        private string vitale_id;

        public string cps_ressource;

        public string vitale_ressource;

        private CPS_Status cpsStatus;

        /// <summary>
        /// Set once initialiserCarteVitale falls back to NFCReader and gets STATUT_PRET. From then
        /// on, tester_carte_vitale asks NFCReader instead of reading the counter. It is not cleared
        /// anywhere in this class.
        /// </summary>
        private bool utilise_pcsc;

        public NFCReader cardReader;

        public relectureCartePsCallback relectureCartePsCallbackPtr;

        private NFCReader.Statut_Lecteur vitale_status = NFCReader.Statut_Lecteur.STATUT_NON_PRET;

        /// <summary>
        /// Native counter read, called here with NumCoupleur 2, returning counter, presence and
        /// voltage through ref parameters. Both callers catch the exception raised when the call
        /// cannot be made.
        /// </summary>
        [DllImport("lcc.DLL")]
        public static extern int LireCompteurCarte(string NomRessourceLecteur, short NumCoupleur, ref int pValueCompteur, ref int pEtatPresence, ref int pEtatTension);

        /// <summary>
        /// Starts with PS generation forced and the default lifetimes. If NFCReader construction
        /// throws, cardReader stays null; if Watch throws, the reader stays assigned. Either
        /// exception is swallowed.
        /// </summary>
        public AssertionFactory()
        {
            this.generationAssertionPS = true;
            this.assertion = null;
            this.AttributeStatementPS = null;
            this.AttributeStatementVitale = null;
            this.AttributeStatementAPCV = null;
            this.ValiditeAssertionPS = DELAI_VALIDITE_ASSERTION_PS;
            this.ValiditeAssertionVitale = DELAI_VALIDITE_ASSERTION_VITALE;
            this.avecSignatureVitale = false;
            this.relectureCartePsCallbackPtr = null;
            try
            {
                this.cardReader = new NFCReader(this);
                this.cardReader.Watch();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Does nothing until a callback is assigned to relectureCartePsCallbackPtr.
        /// </summary>
        public void relectureCartePs(string codePorteur)
        {
            if (this.relectureCartePsCallbackPtr != null)
            {
                this.relectureCartePsCallbackPtr(cps_ressource, vitale_ressource, codePorteur);
            }
        }

        /// <summary>
        /// Prepares PIN-logged signing without touching the assertion flags. It refreshes
        /// vitale_status, creates the provider only if none exists yet (so an existing provider
        /// keeps its original level flag), and returns false when provider initialization fails.
        /// Otherwise it logs in with codePin and returns true.
        /// </summary>
        public bool initialize_cps_signature(string cps_ressource, string vitale_ressource, int cps_slot_id, int vitale_slot_id, string codePin)
        {
            int compteur = 0;
            this.vitale_status = this.initialiserCarteVitale(vitale_ressource, ref compteur);
            this.cps_ressource = cps_ressource;
            if (this.psSignProv == null)
            {
                this.psSignProv = new PsSignatureProvider(false);
            }
            if (!this.psSignProv.InitializeSignatureProvider(this, cps_ressource))
            {
                return false;
            }
            this.psSignProv.loginToSession(codePin);
            return true;
        }

        public X509Certificate2 getSignatureCertificate()
        {
            if (this.psSignProv == null)
            {
                return null;
            }
            return this.psSignProv.Certificat;
        }

        /// <summary>
        /// A slot is kept only when its description lacks "PSS Reader" and its TokenPresent flag is
        /// clear. A slot named "X" with a token inserted is therefore skipped. An empty slot list
        /// gives an empty result.
        /// </summary>
        public static List<string> getVitaleList()
        {
            List<string> vitaleList = new List<string>();
            List<Slot_t> slotList = Cryptoki.Instance.GetSlotList(false);
            if (slotList.Count == 0)
            {
                return vitaleList;
            }
            for (int i = 0; i < slotList.Count; i++)
            {
                Slot_t.SlotInfo information = slotList[i].getInformation();
                if (!information.Description.Contains("PSS Reader") && (information.Flags & Slot_t.SlotFlag.TokenPresent) != Slot_t.SlotFlag.TokenPresent)
                {
                    vitaleList.Add(information.Description);
                }
            }
            return vitaleList;
        }

        public void SetCertificate(X509Certificate2 certificate)
        {
            if (this.psSignProv != null)
            {
                this.psSignProv.SetCertificate(certificate);
            }
        }

        /// <summary>
        /// Before any provider exists the result is UNDEFINED. With an active PIN session it is
        /// ACTIVE. Otherwise it is NON_PRESENTE when no slot matches cps_ressource, and CHANGED
        /// when a card is present but the session is not PIN-active.
        /// </summary>
        public CPS_Status CpsStatus()
        {
            if (this.psSignProv != null)
            {
                if (this.psSignProv.EtatSession == SessionStatus.PinActif)
                {
                    return CPS_Status.CPS_ACTIVE;
                }
                if (CpsUtil.getCpsSlot(this.cps_ressource) == null)
                {
                    return CPS_Status.CPS_NON_PRESENTE;
                }
                return CPS_Status.CPS_CHANGED;
            }
            return CPS_Status.CPS_UNDEFINED;
        }

        /// <summary>
        /// Either copies the lcc.dll counter into compteur and reports STATUT_PRET whatever the
        /// return code, or defers to NFCReader and leaves compteur unchanged. For example, retour
        /// 0x10 with counter 5 gives compteur 5, while retour 0x10 with all three outputs at 0xFF
        /// defers.
        /// </summary>
        public NFCReader.Statut_Lecteur initialiserCarteVitale(string resVitale, ref int compteur)
        {
            int retour;
            int value_compteur = 0;
            int etat_presence = 0;
            int etat_tension = 0;
            bool compteur_force = false;

            // Without lcc.dll in the application instance folder, the NFCReader counter stands in
            // and the NFCReader path is forced.
            if (!File.Exists(CommonServices.cheminInstanceApplication + "/lcc.dll"))
            {
                value_compteur = NFCReader.compteurCarte;
                retour = 0;
                compteur_force = true;
            }
            else
            {
                try
                {
                    retour = AssertionFactory.LireCompteurCarte(resVitale, 2, ref value_compteur, ref etat_presence, ref etat_tension);
                }
                catch (Exception)
                {
                    value_compteur = NFCReader.compteurCarte;
                    retour = 0;
                    compteur_force = true;
                }
            }


            // && binds tighter than ||, so this reads as compteur_force OR all four equality tests
            // together.
            if (compteur_force || retour == 0x10 && value_compteur == 0xFF &&
                etat_presence == 0xFF && etat_tension == 0xFF)
            {
                NFCReader.Statut_Lecteur etat = NFCReader.Statut_Lecteur.STATUT_PRET;
                
                // If updateVitaleStatus throws, etat keeps its initial STATUT_PRET and
                // utilise_pcsc is left as it was.
                try
                {
                    etat = NFCReader.updateVitaleStatus(resVitale, ref NFCReader.pcsc_card);
                    if (etat == NFCReader.Statut_Lecteur.STATUT_PRET)
                        utilise_pcsc = true;
                }
                catch (Exception)
                {
                }

                return etat;
            }
            else
            {
                compteur = value_compteur;
                return NFCReader.Statut_Lecteur.STATUT_PRET;
            }

        }

        /// <summary>
        /// On the NFCReader path the status is also cached in vitale_status. The counter path only
        /// maps TestCarteVitale_Standard's result to PRET or NON_PRET and leaves vitale_status
        /// unchanged.
        /// </summary>
        public NFCReader.Statut_Lecteur tester_carte_vitale(string resVitale, int ancien_compteur)
        {
            if (utilise_pcsc)
            {
                this.vitale_status = NFCReader.get_vitale_status(ref NFCReader.pcsc_card);
                return this.vitale_status;
            }

            if (this.TestCarteVitale_Standard(resVitale, ancien_compteur))
            {
                return NFCReader.Statut_Lecteur.STATUT_PRET;
            }
            else
            {
                return NFCReader.Statut_Lecteur.STATUT_NON_PRET;
            }

        }

        /// <summary>
        /// Returns false when the Vitale card is not ready, meaning a level 1 test failed without
        /// Vitale signing or MustRegenerateVitaleAssertion returned false. It throws
        /// AssertionException when provider initialization fails or MustRegenerateCpsAssertion
        /// finds no card. The ref compteur is read but not changed.
        /// </summary>
        public bool initialize_assertions(bool isLevel1Assertion, string cps_id, string vitale_id, ref int compteur, bool utilise_une_assertion_vitale, string cps_ressource, string vitale_ressource, int cps_slot_id, int vitale_slot_id, CPS_Status cpsStatus = CPS_Status.CPS_UNDEFINED, bool utilise_une_assertion_apcv=false)
        {
            this.cps_id = cps_id;
            this.vitale_id = vitale_id;
            this.cps_ressource = cps_ressource;
            this.vitale_ressource = vitale_ressource;
            this.utilise_une_assertion_vitale = utilise_une_assertion_vitale;
            this.cpsStatus = cpsStatus;
            if (isLevel1Assertion)
            {
                this.generationAssertionPS = true;
                this.generationAssertionVitale = true;
            }
            // MustRegenerateCpsAssertion must run first because it clears generationAssertionPS.
            // The stored-file check that follows only runs when that returns false, and can set
            // the flag back to true.
            if (!isLevel1Assertion && !this.MustRegenerateCpsAssertion())
            {
                this.chargerAncienneAssertionPS();
            }
            // The provider is built only when a PS assertion is due, and isLevel1Assertion is used
            // only on that first creation.
            if (this.generationAssertionPS)
            {
                if (this.psSignProv == null)
                {
                    this.psSignProv = new PsSignatureProvider(isLevel1Assertion);
                }
                if (!this.psSignProv.InitializeSignatureProvider(this, cps_ressource))
                {
                    throw new AssertionException("psSignProv.InitializeSignatureProvider erreur");
                }
            }
            // Stored before the Vitale tests because tester_carte_vitale and
            // MustRegenerateVitaleAssertion compare the card against it.
            this.compteur_carte_vitale = compteur;

            if (utilise_une_assertion_vitale)
            {
                if (isLevel1Assertion)
                {
                    // With avecSignatureVitale set, the card test is skipped and level 1
                    // continues.
                    if (!this.avecSignatureVitale && this.tester_carte_vitale(vitale_ressource, this.compteur_carte_vitale) != NFCReader.Statut_Lecteur.STATUT_PRET)
                    {
                        return false;
                    }
                }
                else if (!this.MustRegenerateVitaleAssertion())
                {
                    return false;
                }
            }

            // MustRegenerateAPCVAssertion returns true on every path, so this branch decides only
            // the APCV flag.
            if (utilise_une_assertion_apcv && !this.MustRegenerateAPCVAssertion())
            {
                return false;
            }

            return true;

        }

        public X509Certificate2 getCertificate(string labelCertif)
        {
            if (this.psSignProv != null)
            {
                return this.psSignProv.GetCertificate(labelCertif);
            }
            return null;
        }
        public void disposeSession()
        {
            if (this.psSignProv != null)
            {
                this.psSignProv.disposeSession();
            }
        }

        public static string Version
        {
            get
            {
                return typeof(AssertionFactory).Assembly.GetName().Version.ToString();
            }
        }

        /// <summary>
        /// Seconds added to a stored assertion's IssueInstant to decide expiry; settable after
        /// construction.
        /// </summary>
        public double ValiditeAssertionPS { get; set; }

        public double ValiditeAssertionVitale { get; set; }

        /// <summary>
        /// Only ever sets generationAssertionPS to true, relying on the caller having cleared it. A
        /// missing or unparsable file forces regeneration. A file without IssueInstant, Subject or
        /// NameID throws from the cast or from First.
        /// </summary>
        public void chargerAncienneAssertionPS()
        {
            if (!File.Exists(CommonServices.cheminInstanceApplication + "/TLSI/assertionPS.xml"))
            {
                this.assertion = null;
            }
            else
            {
                try
                {
                    this.assertion = XDocument.Load(CommonServices.cheminInstanceApplication + "/TLSI/assertionPS.xml");
                }
                catch (Exception e)
                {
                    string message = e.Message;
                    this.assertion = null;
                }
            }

            if (this.assertion != null)
            {
                this.tempsAssertionPS = (DateTime)this.assertion.Root.Attribute("IssueInstant");
                TimeSpan diff_temps = (this.tempsAssertionPS - DateTime.UtcNow);
                // Issued at 10:00 UTC with 3600 seconds of validity and checked at 11:05 gives an
                // expired assertion.
                if (this.tempsAssertionPS.AddSeconds(this.ValiditeAssertionPS).CompareTo(DateTime.UtcNow) < 0)
                {
                    this.generationAssertionPS = true;
                    return;
                }
                else if (diff_temps.Minutes > 30 || diff_temps.Hours > 0 || diff_temps.Days > 0)
                {
                    this.generationAssertionPS = true;
                    return;
                }
                else
                {
                    XNamespace xmlns2 = "urn:oasis:names:tc:SAML:2.0:assertion";
                    XElement el1 = this.assertion.Descendants(xmlns2 + "Subject").First<XElement>();
                    // A stored assertion for another card (its NameID differs from cps_id) is
                    // replaced.
                    if (cps_id != el1.Descendants(xmlns2 + "NameID").First<XElement>().Value)
                    {
                        this.generationAssertionPS = true;
                        return;
                    }
                }
            }
            else
            {
                this.generationAssertionPS = true;
            }
        }

        /// <summary>
        /// Clears the PS flag first, and an active PIN session overrides the status passed in. A
        /// missing card throws with code 666, which the exception formats as 029A. UNDEFINED or
        /// CHANGED returns true with the flag set, and ACTIVE returns false so the caller reloads
        /// the stored file.
        /// </summary>
        public bool MustRegenerateCpsAssertion()
        {
            this.generationAssertionPS = false;
            if (this.psSignProv != null && this.psSignProv.EtatSession == SessionStatus.PinActif)
            {
                this.cpsStatus = CPS_Status.CPS_ACTIVE;
            }
            if (this.cpsStatus == CPS_Status.CPS_NON_PRESENTE)
            {
                throw new AssertionException("CPS non valide", 666);
            }
            if (this.cpsStatus == CPS_Status.CPS_UNDEFINED || this.cpsStatus == CPS_Status.CPS_CHANGED)
            {
                this.generationAssertionPS = true;
            }
            else
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// On the NFCReader path it returns true without checks. Otherwise only the counter and
        /// presence outputs of the native call are used. For example, ancien_compteur 12 and a read
        /// of 13 shows "(13 / 12)" and returns false.
        /// </summary>
        public bool TestCarteVitale_Standard(string resVitale, int ancien_compteur)
        {
            int value_compteur = 0;
            int etat_presence = 0;
            int etat_tension = 0;

            if (!File.Exists(CommonServices.cheminInstanceApplication + "/lcc.dll"))
            {
                value_compteur = NFCReader.compteurCarte;
                etat_presence = 1;
            }
            else
            {
                try
                {
                    AssertionFactory.LireCompteurCarte(resVitale, 2, ref value_compteur, ref etat_presence, ref etat_tension);
                }
                catch (Exception)
                {
                    value_compteur = NFCReader.compteurCarte;
                    etat_presence = 1;
                }
            }

            // ancien_compteur 0 means there is no earlier read to compare, so the card is
            // accepted. If lcc.dll is missing or throws, presence is assumed and only the
            // NFCReader counter is compared with ancien_compteur.
            if (!this.utilise_pcsc)
            {
                if (ancien_compteur == 0)
                {
                    return true;
                }
                else if (etat_presence != 1)
                {
                    TLSI_librairie.AfficherPopUp("Erreur : la carte Vitale est absente\nLisez la carte Vitale et choisissez un patient" + string.Concat(
                        new string[]
                            {
        " etat presence = ", etat_presence.ToString()
                            }), PopupErreurType.Erreur, "");
                    return false;
                }
                else if (value_compteur != ancien_compteur)
                {
                    TLSI_librairie.AfficherPopUp(string.Concat(new string[]
                        {
        "Erreur : la carte Vitale a été relue après le choix du patient\n",
        "Relisez la carte Vitale et choisissez un patient\n(",
        value_compteur.ToString(),
        " / ",
                        ancien_compteur.ToString(),
        ")"
                        }), PopupErreurType.Erreur, "");
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Returns false only when the card is not ready. Otherwise it returns true, and
        /// generationAssertionVitale alone says whether a rebuild is due.
        /// </summary>
        public bool MustRegenerateVitaleAssertion()
        {
            this.generationAssertionVitale = false;
            if (this.tester_carte_vitale(this.vitale_ressource, this.compteur_carte_vitale) == NFCReader.Statut_Lecteur.STATUT_PRET)
            {
                string file_assertion = CommonServices.cheminInstanceApplication + "/TLSI/assertionVitale.xml";

                if (!File.Exists(file_assertion))
                {
                    this.assertionVitale = null;
                }
                else
                {
                    try
                    {
                        this.assertionVitale = XDocument.Load(file_assertion);
                    }
                    catch (Exception)
                    {
                        this.assertionVitale = null;
                    }
                }
                if (this.assertionVitale != null)
                {
                    this.tempsAssertionVitale = (DateTime)this.assertionVitale.Root.Attribute("IssueInstant");
                    // A future IssueInstant sets the flag but does not return, so the subject
                    // check still runs.
                    if (this.tempsAssertionVitale.CompareTo(DateTime.UtcNow) > 0)
                    {
                        this.generationAssertionVitale = true;
                    }
                    // Issued at 10:00 UTC with 1200 seconds of validity and checked at 10:25 gives
                    // an expired assertion and returns at once.
                    if (this.tempsAssertionVitale.AddSeconds(this.ValiditeAssertionVitale).CompareTo(DateTime.UtcNow) < 0)
                    {
                        this.generationAssertionVitale = true;
                        return true;
                    }
                    XNamespace xmlns = "urn:oasis:names:tc:SAML:2.0:assertion";
                    XElement el1 = this.assertionVitale.Descendants(xmlns + "Subject").First<XElement>();
                    if (this.vitale_id != el1.Descendants(xmlns + "NameID").First<XElement>().Value)
                    {
                        this.generationAssertionVitale = true;
                    }
                }
                else
                {
                    this.generationAssertionVitale = true;
                }

            }
            else
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Same checks as the Vitale method but with no card test. It reuses tempsAssertionVitale
        /// and ValiditeAssertionVitale, and compares NameID with vitale_id.
        /// </summary>
        public bool MustRegenerateAPCVAssertion()
        {
            this.generationAssertionAPCV = false;
            string file_assertion = CommonServices.cheminInstanceApplication + "/TLSI/assertionAPCV.xml";

            if (!File.Exists(file_assertion))
            {
                this.assertionAPCV = null;
            }
            else
            {
                try
                {
                    this.assertionAPCV = XDocument.Load(file_assertion);
                }
                catch (Exception)
                {
                    this.assertionAPCV = null;
                }
            }
            if (this.assertionAPCV != null)
            {
                this.tempsAssertionVitale = (DateTime)this.assertionAPCV.Root.Attribute("IssueInstant");
                if (this.tempsAssertionVitale.CompareTo(DateTime.UtcNow) > 0)
                {
                    this.generationAssertionAPCV = true;
                }
                if (this.tempsAssertionVitale.AddSeconds(this.ValiditeAssertionVitale).CompareTo(DateTime.UtcNow) < 0)
                {
                    this.generationAssertionAPCV = true;
                    return true;
                }
                XNamespace xmlns = "urn:oasis:names:tc:SAML:2.0:assertion";
                XElement el1 = this.assertionAPCV.Descendants(xmlns + "Subject").First<XElement>();
                if (this.vitale_id != el1.Descendants(xmlns + "NameID").First<XElement>().Value)
                {
                    this.generationAssertionAPCV = true;
                }
            }
            else
            {
                this.generationAssertionAPCV = true;
            }

            return true;
        }
        /// <summary>
        /// When true, the level 1 Vitale card test is skipped and the Vitale and APCV getters
        /// return null instead of building, leaving their flags set.
        /// </summary>
        public bool avecSignatureVitale { get; set; }
        public SamlAttributeStatement AttributeStatementPS { get; set; }

        public SamlAttributeStatement AttributeStatementVitale { get; set; }

        public SamlAttributeStatement AttributeStatementAPCV { get; set; }


        /// <summary>
        /// psSignProv must already be initialized. The subject comes from the certificate in
        /// X509SubjectName format, with the card type and simple name taken from it, and the issue
        /// time is tempsGenerationAdrUTC. The saved file is the one chargerAncienneAssertionPS
        /// reloads later, and clearing the flag makes later reads return this cached document.
        /// </summary>
        public XDocument AssertionPS
        {
            get
            {
                if (generationAssertionPS)
                {
                    SamlAssertion samlAssertion = new SamlAssertion(psSignProv);
                    if (AttributeStatementPS != null)
                    {
                        samlAssertion.AttributeStatement = AttributeStatementPS;
                    }
                    X509Certificate2 certificat = psSignProv.Certificat;
                    string cardType = CpsUtil.getCardType(certificat);
                    if (!Directory.Exists(CommonServices.cheminInstanceApplication + "\\TLSI\\"))
                    {
                        Directory.CreateDirectory(CommonServices.cheminInstanceApplication + "\\TLSI\\");
                    }
                    assertion = samlAssertion.build(true, "urn:oasis:names:tc:SAML:1.1:nameid-format:X509SubjectName", certificat.Subject, cardType, certificat.GetNameInfo(X509NameType.SimpleName, false), tempsGenerationAdrUTC, false);
                    assertion.Save(CommonServices.cheminInstanceApplication + "/TLSI/assertionPS.xml");
                    tempsAssertionPS = tempsGenerationAdr;
                    generationAssertionPS = false;
                }
                return assertion;
            }
        }
        /// <summary>
        /// Signs through a SamlAssertion bound to the PS provider, so psSignProv must exist; the
        /// attribute statement is applied when set.
        /// </summary>
        public string signData(string data)
        {
            SamlAssertion samlAssertion = new SamlAssertion(psSignProv);
            if (AttributeStatementPS != null)
            {
                samlAssertion.AttributeStatement = AttributeStatementPS;
            }
            string cardType = CpsUtil.getCardType(psSignProv.Certificat);
            return samlAssertion.signData(data);
        }
        /// <summary>
        /// Built without a signature provider, with cps_id, "VITALE" and vitale_id. It is saved to
        /// the file MustRegenerateVitaleAssertion checks, and the flag is then cleared so the
        /// cached document is returned.
        /// </summary>
        public XDocument AssertionVitale
        {
            get
            {
                if (this.generationAssertionVitale)
                {
                    if (this.avecSignatureVitale)
                    {
                        return null;
                    }
                    SamlAssertion samlAssertion = new SamlAssertion(null);
                    if (this.AttributeStatementVitale != null)
                    {
                        samlAssertion.AttributeStatement = this.AttributeStatementVitale;
                    }
                    this.assertionVitale = samlAssertion.build(false, null, this.cps_id, "VITALE", this.vitale_id, AssertionFactory.tempsGenerationAdrUTC, false);
                    this.assertionVitale.Save(CommonServices.cheminInstanceApplication + "/TLSI/assertionVitale.xml");
                    this.generationAssertionVitale = false;
                }
                return this.assertionVitale;
            }
        }

        /// <summary>
        /// Same as the Vitale getter except that the last build argument is true and the file is
        /// assertionAPCV.xml.
        /// </summary>
        public XDocument AssertionAPCV
        {
            get
            {
                if (this.generationAssertionAPCV)
                {
                    if (this.avecSignatureVitale)
                    {
                        return null;
                    }
                    SamlAssertion samlAssertion = new SamlAssertion(null);
                    if (this.AttributeStatementAPCV != null)
                    {
                        samlAssertion.AttributeStatement = this.AttributeStatementAPCV;
                    }
                    this.assertionAPCV = samlAssertion.build(false, null, this.cps_id, "VITALE", this.vitale_id, AssertionFactory.tempsGenerationAdrUTC, true);
                    this.assertionAPCV.Save(CommonServices.cheminInstanceApplication + "/TLSI/assertionAPCV.xml");
                    this.generationAssertionAPCV = false;
                }
                return this.assertionAPCV;
            }
        }

        /// <summary>
        /// Requires psSignProv to have been created by one of the initialize methods.
        /// </summary>
        public byte[] getValueFromAttributeSession(cryptoki.CryptokiClass classe, string label)
        {
            return this.psSignProv.getValueFromAttributeSession(classe, label);
        }
    }
}
