/*
 * Holds the shared state and field-position tables used to read a Vitale card and to build
 * beneficiary data from it. The parameter and result classes carry values between steps, the
 * cartevitale struct keeps the raw blocks taken from the card, and a large set of static short
 * variables gives the position of each field inside a block. Those positions all start at zero and
 * only get real values from one of the two loader methods. Both loaders assign many of the same
 * names to different positions, so the loader called last decides how every later field lookup is
 * resolved. The DllImport at the end exposes a native card-counter query.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

/// <summary>
/// StandardModule marks the class as a Visual Basic module, so VB callers can reach its members
/// without naming the class.
/// </summary>
[StandardModule]
public static class structures_publiques_cartevitale
{
    
    /// <summary>
    /// Every field starts at its default: index_beneficiaire is 0 and all five flags are false.
    /// </summary>
    public class parametresMiseAJourBeneficiaire
    {
        

        public short index_beneficiaire;
        

        public bool tpAmc;
        

        public bool DRE;
        

        public bool acte_en_serie;
        

        public bool AME;
        

        public bool forcageFinMut;
    }
    
    public class parametresComplementaireStructure
    {
        
        /// <summary>
        /// Starts at 1, whereas index_beneficiaire in parametresMiseAJourBeneficiaire has no
        /// initializer and starts at 0.
        /// </summary>
        public int index_beneficiaire = 1;
        
        /// <summary>
        /// Every string field in this class is initialized to "", so a freshly built instance holds
        /// no null strings until code assigns one.
        /// </summary>
        public string noAdherent = "";
        
        public string contrat = "";
        
        public string routage = "";
        
        public string domaine = "";
        
        public string indicateurDeTraitement = "";
        
        public string hote = "";
        
        public string codeSTS = "";
        
        public string noAssureAMC = "";
        
        public string numeroAMC = "";
        
        public string type = "";
        
        public string critSec = "";
        
        public string debutValidite = "";
        
        public string finValidite = "";

        

        /// <summary>
        /// Has no initializer, so it starts at DateTime.MinValue until a caller sets it.
        /// </summary>
        public System.DateTime dateDeReference;
        

        public bool forcageTopM;
        

        public bool tagDonneesFiches;
        

        public bool attestationPresentee;
        

        public bool priseEnCharge;
        

        public bool reponseDevaforableAccordAMO;
        

        public string referencePriseEnChargeAmc = "";
        

        public bool mutuelleAnnulee;
        

        public bool modifAutoContrat;
        

        public bool horsTP;
    }
    
    /// <summary>
    /// Unlike parametresComplementaireStructure, these strings have no initializer and start as
    /// null, and enErreur starts at ErreurComplementaire_OK because that is the enum's zero value.
    /// </summary>
    public class retour_valider_parametres_complementaires_manuels_str
    {
        

        public ErreurComplementaire enErreur;
        

        public string indicateurDeTraitement;
        

        public string routage;
        

        public string codeSTS;
        

        public bool miseAJourContratComplementaire;
        

        public bool forcageDRE;
    }
    
    /// <summary>
    /// typeComplementaire starts at Aucune, the zero member, and parametres stays null until an
    /// instance is attached.
    /// </summary>
    public class infosComplementaireStr
    {
        

        public typeComplementaireEnum typeComplementaire;
        

        public bool possedeDesDroitsComplementairesADateRefAMCb;
        

        public parametresComplementaireStructure parametres;
    }
    
    /// <summary>
    /// All flags start false except immatriculationNIR and referencehorsdroitsAMO, which start
    /// true; typeCarteVitale starts at typeCarteVitale_Normal, and infosComplementaire starts null.
    /// </summary>
    public class retourMiseAJourBeneficiaireStr
    {
        

        public bool enfant;
        

        public bool carteEnOppositon;
        

        public typeCarteVitaleEnum typeCarteVitale;
        

        public infosComplementaireStr infosComplementaire;
        

        /// <summary>
        /// Without an initializer this date starts at DateTime.MinValue.
        /// </summary>
        public System.DateTime dateDeReferenceAMO;
        

        public bool estContratCMU_140;
        

        public bool immatriculationNIR = true;
        

        public bool referencehorsdroitsAMO = true;
        

        public string dateDebutDroits = "";
        

        public string dateFinDroits = "";
    }
    
    public class parametresDifferencesADRStructure
    {
        

        public bool recupereDonnnesDeCarteVitale;
        

        public bool forcerComparaisonOk;
        

        public string nomDeFamille = "";
        

        public string nomUsuel = "";
        

        public string prenom = "";
        

        public string qualite = "";
        

        /// <summary>
        /// This is the only flag in the class that starts true; recupereDonnnesDeCarteVitale and
        /// forcerComparaisonOk start false.
        /// </summary>
        public bool ancienMedecinTraitant = true;
        

        public string regime = "";
        

        public string caisse = "";
        

        public string centre = "";
        

        public string codeGestion = "";
        

        public string situationParticuliere = "";
        

        public string identAncienneMut = "";
        

        /// <summary>
        /// Starts at -1 rather than the default 0, so a value of 0 here can only come from an
        /// explicit assignment.
        /// </summary>
        public int ancienIndexAmo = -1;
        

        public string ancienAld = "";
        

        public string ancienneSituation = "";
    }
    
    /// <summary>
    /// Every field is a string initialized to "", so nothing in a new instance is null.
    /// </summary>
    public class parametresADRStructure
    {
        

        public string nomDeFamille = "";
        

        public string nomUsuel = "";
        

        public string prenom = "";
        

        public string qualite = "";
        

        public string regime = "";
        

        public string caisse = "";
        

        public string centre = "";
        

        public string adresseLigne1 = "";
        

        public string adresseLigne2 = "";
        

        public string contratMutuelle = "";
        

        public string garantiesMutuelle = "";
        

        public string indicateur_de_traitement_mutuelle = "";
        

        public string aiguillageSTS = "";
        

        public string debutMutuelle = "";
        

        public string finMutuelle = "";
        

        public string finDroits = "";
        

        public string libelleVitale = "";
    }
    
    /// <summary>
    /// All flags start false, and etat_accident and etat_ald start at Non_defini, the zero member
    /// of their enums, so an unset state differs from an explicit Non_accident or Non_ald.
    /// </summary>
    public class parametresVitaleStructure
    {
        

        public bool utiliseAdrPourMutuelle;
        

        public bool contratACS_TP_SOCIAL_AMO;
        

        public bool pas_de_tiers_payant_part_complementaire;
        

        public bool contrat_ald;
        

        public bool complementaire_indiquee;
        

        public bool conventionMedecinReferent;
        

        public bool creationPatient;
        

        public bool miseAJourPatient;
        

        public etatAccident etat_accident;
        

        public etatAld etat_ald;
        

        public bool aldParActe;
        

        public bool tpAmo;
        

        public bool tpAmc;
        

        public bool AME;
        

        public bool DRE;
        

        public bool accident_de_travail;
        

        public bool regimeAt08;
    }
    
    /// <summary>
    /// Because this is a struct, its two arrays are null in a default value such as the static
    /// VITALE field, and Initialize must run before benef or cbenef is indexed.
    /// </summary>
    public struct cartevitale
    {
        public Structures_publiques_services.SSVBloc assure;
        public Structures_publiques_services.SSVBloc amofamille;
        public Structures_publiques_services.SSVBloc accidenttravail;
        /// <summary>
        /// VBFixedArray(19) records a Visual Basic upper bound of 19, which means 20 elements from
        /// 0 to 19; the attribute allocates nothing itself, which is why Initialize creates arrays
        /// of length 20.
        /// </summary>
        [VBFixedArray(19)]
        public Structures_publiques_services.SSVBloc[] benef;
        [VBFixedArray(19)]
        public complementbeneficiaire140[] cbenef;
        public string orgadest;
        public string centreinfo;

        /// <summary>
        /// Each call replaces both arrays with fresh ones, dropping any blocks stored earlier;
        /// called on the static VITALE field, it changes that field in place, because a method
        /// called on a struct field works on the field's own storage.
        /// </summary>
        public void Initialize()
        {
            this.benef = new Structures_publiques_services.SSVBloc[20];
            this.cbenef = new complementbeneficiaire140[20];
        }
    }
    
    /// <summary>
    /// nomUsuel has no initializer and starts null, while every other string in the class starts as
    /// "".
    /// </summary>
    public class infosGeneralesPatient
    {
        

        public string nomUsuel;
        

        public bool DroitsAMO;
        

        public string nomFamille = "";
        

        public string prenom = "";
        

        public string adresse_ligne1 = "";
        

        public string intituleAdresse = "";
        

        public string rue = "";
        

        public string adresse_ligne4 = "";
        

        public string adresse_ligne5 = "";
        

        public string codePostal = "";
        

        public string ville = "";
        

        public string dateDeNaissance = "";
        

        public string rang = "";
        

        public string qualite = "";
        

        public string regime = "";
        

        public string caisse = "";
        

        public string centre = "";
        

        public string code_gestion = "";
        

        public string type_identification = "";
        

        public string num_ss = "";
        

        public string codeAld = "";
        

        public string codeSituation = "";
        

        public string type_carte_vitale = "";
        

        public string numeroSerieVitale = "";
        

        public string codeSituationParticuliere = "";
        

        public string dateFinDroitsAMO = "";
    }
    
    /// <summary>
    /// The arrays mutuelles and permuts start null and nbPerMutuelle starts at 0, with nothing in
    /// the class tying that count to an array length; the first seven strings start null and the
    /// rest start as "".
    /// </summary>
    public class infosComplementairesBase
    {
        

        public int nbPerMutuelle;
        

        public Structures_publiques_services.SSVBloc[] mutuelles;
        

        public Structures_publiques_services.SSVBloc[] permuts;
        

        public string numAdherent;
        

        public string noAssureAMC;
        

        public string domaineAMC;
        

        public string routageAMC;
        

        public string hotegestionnaireAMC;
        

        public string conventionreferent;
        

        public string num_complementaire_EDI;
        

        public string Num_OrganismeComplementaire = "";
        

        public string ServiceSTS = "";
        

        public string Mode_AMC = "";
        

        public string PieceJustificative = "";
        

        public string Garanties = "";
        

        public string Type_AMC = "";
        

        public string IndicateurDeTraitement = "";
        

        public string AiguillageSTS = "";
        

        public string Debut = "";
        

        public string Fin = "";
    }
    
    /// <summary>
    /// Every string field starts null and identPatient starts at 0, since no field in this class
    /// has an initializer.
    /// </summary>
    public class donnpatass
    {
        

        public int identPatient;
        

        public string nom;
        

        public string prenom;
        

        public string nomUtilise;
        

        public string nomNaissance;
        

        public string prenomUtilise;
        

        public string nomass;
        

        public string prenomass;
        

        public string sexe;
        

        public string adresse;
        

        public string cp;
        

        public string ville;
        

        public string datenais;
        

        public string numeroimm;
        

        public string qualite;
        

        public string typident;
        

        public string datefindroits;
        

        public string datefincentpcent;
        

        public string libellecv;
        

        public string regime;
        

        public bool patient_tla;
        

        public string medecinReferent;
        

        public bool auto_trans_MSS_pat;
        

        public bool auto_trans_MSS_med;
    }
    
    /// <summary>
    /// Members take the values 0, 1 and 2 in order, so ErreurComplementaire_OK is the default of
    /// any unset field of this type.
    /// </summary>
    public enum ErreurComplementaire
    {
        ErreurComplementaire_OK,
        ErreurComplementaire_Annuler,
        ErreurComplementaire_NePasMettreAJour,
    }
    
    /// <summary>
    /// Each nbX short sits just before the array of the same group, but the arrays are null in a
    /// default value; cartevitale.Initialize allocates only the outer cbenef array, not these inner
    /// ones. rufcomp is a single block even though it is paired with the count nbrufcomp.
    /// </summary>
    public struct complementbeneficiaire140
    {
        public bool presencegroupe105;
        public short nbperdamo;
        public Structures_publiques_services.SSVBloc[] perdamo;
        public short nbpercc;
        public Structures_publiques_services.SSVBloc[] percc;
        public short nbmutuelle;
        public Structures_publiques_services.SSVBloc[] mutuelle;
        public short nbpermutuelle;
        public Structures_publiques_services.SSVBloc[] perdmut;
        public short nbdonneescomp;
        public Structures_publiques_services.SSVBloc[] donneescomp;
        public short nbrufcomp;
        public Structures_publiques_services.SSVBloc rufcomp;
    }
    
    /// <summary>
    /// Non_defini is 0, so it is the value of any etatAccident field that was never assigned.
    /// </summary>
    public enum etatAccident
    {
        Non_defini,
        Non_accident,
        En_accident,
    }
    
    /// <summary>
    /// As with etatAccident, Non_defini is 0 and therefore the default state.
    /// </summary>
    public enum etatAld
    {
        Non_defini,
        Non_ald,
        En_ald,
    }
    
    /// <summary>
    /// The three states take the values 0 to 2, so CarteVitale_Ok is the default.
    /// </summary>
    public enum etatCarteVitale
    {
        CarteVitale_Ok,
        CarteVitale_NonPresente,
        CarteVitale_Relue,
    }
    
    /// <summary>
    /// A struct of four strings, all null in a default value.
    /// </summary>
    public struct organismeAt
    {
        public string numeroOrganisme;
        public string cleNumeroOrganisme;
        public string numeroAt;
        public string dateAt;
    }
    
    /// <summary>
    /// Plain string struct: the assure fields come first and the beneficiaire fields follow, and
    /// all of them are null until assigned.
    /// </summary>
    public struct patientcreationxml
    {
        public string assurenom;
        public string assureprenom;
        public string assureadresse;
        public string assurecp;
        public string assureville;
        public string assuresecu;
        public string assureclesecu;
        public string assureregime;
        public string assurecaisse;
        public string assurecentre;
        public string assuregestion;
        public string assuremutuelle;
        public string assureadherent;
        public string assurefindroits;
        public string beneficiairenom;
        public string beneficiaireprenom;
        public string beneficiaireadresse;
        public string beneficiairecp;
        public string beneficiaireville;
        public string beneficiairedatenaissance;
        public string beneficiairequalite;
        public string beneficiairetypeimmat;
        public string beneficiaireranggem;
        public string beneficiairelibellevitale;
    }
    
    /// <summary>
    /// typeCarteVitale_Normal is 0, so it is the default card type.
    /// </summary>
    public enum typeCarteVitaleEnum
    {
        typeCarteVitale_Normal,
        typeCarteVitale_Demo,
        typeCarteVitale_Test,
    }
    
    /// <summary>
    /// The twelve members take the values 0 to 11 in declaration order, so inserting a member
    /// shifts the values of all members after it; Aucune is the default.
    /// </summary>
    public enum typeComplementaireEnum
    {
        Aucune,
        CMU_Non140,
        CMU_Caisse,
        CMU_Complementaire,
        SortantDeCMU,
        CMU_Complementaire_Autre,
        CMU_Complementaire_TiersPayantCoordonne,
        BeneficiaireACS,
        ACS_A,
        ACS_B,
        ACS_C,
        AME,
    }
    
    /// <summary>
    /// Matches the 140 loader, which gives beneficiary fields the positions 0 to 17, from
    /// VITALE_NOM_PATRO to VITALE_RUF_AMO.
    /// </summary>
    public const int BENEFICIAIRE_FIELDS_COUNT = 18;
    
    /// <summary>
    /// Matches the 140 loader's assure positions 0 to 13, from VITALE_TYPE_CARTE to
    /// VITALE_RUF_FAMILLE.
    /// </summary>
    public const int ASSURE_FIELDS_COUNT = 14;
    
    public const int PERCC_FIELDS_COUNT = 4;
    
    public const int AT_FIELDS_COUNT = 9;
    
    /// <summary>
    /// Matches the two period positions VITALE_MUT_DEBUTDROITS = 0 and VITALE_MUT_FINDROITS = 1.
    /// </summary>
    public const int PERMUT_FIELDS_COUNT = 2;
    
    /// <summary>
    /// Matches the six mutuelle positions, from VITALE_MUT_IDENT = 0 to VITALE_MUT_AIGUILLAGESTS =
    /// 5.
    /// </summary>
    public const int MUTUELLE_FIELDS_COUNT = 6;
    
    /// <summary>
    /// Matches the twelve complement positions, from VITALE_COMPL_COMPB2 = 0 to
    /// VITALE_COMPL_SERVICESSTS = 11.
    /// </summary>
    public const int DONNEES_COMP_FIELDS_COUNT = 12;
    
    /// <summary>
    /// Block type numbers run from 101 to 111 with no 110; ASSURE_TYPE and BENEFICIAIRE_TYPE hold
    /// the same values that the 140 loader writes into VITALE_NO_BLOC_ASSURE and
    /// VITALE_NO_BLOC_BENEFICIAIRE.
    /// </summary>
    public const int ASSURE_TYPE = 101;
    
    public const int AMO_FAMILLE_TYPE = 102;
    
    public const int AT_TYPE = 103;
    
    public const int BENEFICIAIRE_TYPE = 104;
    
    public const int PER_AMO_TYPE = 105;
    
    public const int PER_CC_TYPE = 106;
    
    public const int MUTUELLE_TYPE = 107;
    
    public const int PERIODE_MUTUELLE_TYPE = 108;
    
    public const int DONNEES_COMP_TYPE = 109;
    
    public const int RUF_TYPE = 111;
    
    /// <summary>
    /// All the field-position variables from here on are 0 until a loader runs; the ones only the
    /// 140 loader sets keep 0, or their earlier 140 value, after chargerconstcommelirevitale runs.
    /// </summary>
    public static short VITALE_DATE_FIN_VALIDITE = 0;
    
    public static short VITALE_DONNEES_RUF1 = 0;
    
    public static short VITALE_DONNEES_RUF2 = 0;
    
    public static short VITALE_DONNEES_RUF = 0;
    
    public static short VITALE_ADRESSE2 = 0;
    
    public static short VITALE_ADRESSE3 = 0;
    
    public static short VITALE_ADRESSE4 = 0;
    
    public static short VITALE_ADRESSE5 = 0;
    
    public static short VITALE_NIR_CERTIFIE = 0;
    
    public static short VITALE_CLE_NIR_CERTIFIE = 0;
    
    public static short VITALE_DATE_NIR_CERTIFIE = 0;
    
    public static short VITALE_RUF_FAMILLE = 0;
    
    public static short VITALE_SERVICE_AMO = 0;
    
    public static short VITALE_DEBUT_SERVICE_AMO = 0;
    
    public static short VITALE_FIN_SERVICE_AMO = 0;
    
    public static short VITALE_RUF_AMO = 0;
    
    public static short VITALE_MUT_IDENT = 0;
    
    public static short VITALE_MUT_GARANTIES = 0;
    
    public static short VITALE_MUT_INDICTRT = 0;
    
    public static short VITALE_MUT_TYPSERVSTS = 0;
    
    public static short VITALE_MUT_SERVICESSTS = 0;
    
    public static short VITALE_MUT_AIGUILLAGESTS = 0;
    
    public static short VITALE_MUT_DEBUTDROITS = 0;
    
    public static short VITALE_MUT_FINDROITS = 0;
    
    public static short VITALE_COMPL_COMPB2 = 0;
    
    public static short VITALE_COMPL_COMPEDI = 0;
    
    public static short VITALE_COMPL_ADHERENT = 0;
    
    public static short VITALE_COMPL_INDICTRT = 0;
    
    public static short VITALE_COMPL_DEBUTVALID = 0;
    
    public static short VITALE_COMPL_FINVALID = 0;
    
    public static short VITALE_COMPL_ROUTAGE = 0;
    
    public static short VITALE_COMPL_IDENTHOTE = 0;
    
    public static short VITALE_COMPL_DOMAINE = 0;
    
    public static short VITALE_COMPL_AIGUILLAGESTS = 0;
    
    public static short VITALE_COMPL_TYPSERVSTS = 0;
    
    public static short VITALE_COMPL_SERVICESSTS = 0;
    
    public static short VITALE_RUF_DONNEESBENEF = 0;
    
    public static short VITALE_TYPE_CARTE = 0;
    
    public static short VITALE_NUMERO_SERIE = 0;
    
    public static short VITALE_NO_BLOC_ASSURE = 0;
    
    public static short VITALE_NO_BLOC_BENEFICIAIRE = 0;
    
    public static short VITALE_TYPE_LECTURE = 0;

    /// <summary>
    /// Set by neither loader, so it stays false unless other code changes it.
    /// </summary>
    public static bool VITALE_MODE_TLA;

    /// <summary>
    /// These variables have no initializer, so like the ones above they are 0 until a loader
    /// assigns them.
    /// </summary>
    public static short VITALE_TYPE_IDENTIFICATION;

    public static short VITALE_NUMERO_IMMAT;

    public static short VITALE_CLE_MATRICULE;

    public static short VITALE_CODE_REGIME;

    public static short VITALE_CAISSE_GESTIONNAIRE;

    public static short VITALE_CENTRE_GESTIONNAIRE;

    public static short VITALE_CODE_GESTION;

    public static short VITALE_NOM_PATRO;

    public static short VITALE_NOM_USUEL;

    public static short VITALE_PRENOM;

    public static short VITALE_ADRESSE;

    public static short VITALE_DATE_NAISSANCE;

    public static short VITALE_RANG_GEMELLAIRE;

    public static short VITALE_QUALITE;

    public static short VITALE_OUVERTURE_DROITS;

    public static short VITALE_ALD;

    public static short VITALE_SITUATION;

    public static short VITALE_COMPL_MUTUELLE;

    public static short VITALE_COMPL_OUVERTURE_DROITS;

    public static short VITALE_COMPL_GARANTIES;

    public static short VITALE_NOMBRE_PERIODES_DROITS_AMO;

    public static short VITALE_NOMBRE_PERIODES_DROITS_AMC;

    public static short VITALE_NOMBRE_PERIODES_COUVERTURE;

    /// <summary>
    /// Null until a caller creates an infosGeneralesPatient and stores it here.
    /// </summary>
    public static infosGeneralesPatient ADR_infos;

    public static string ADR_codePresentationSupportAmo = "";

    public static bool useDifferencesAt;

    public static infosComplementairesBase ADR_infosComplementaires;

    public static bool ADR_existenceDeclarationMedecinTraitant = false;

    /// <summary>
    /// Creating the array makes 21 empty slots, 0 to 20, and no donnpatass objects; each slot is
    /// null until filled.
    /// </summary>
    public static donnpatass[] patient = new donnpatass[21];

    public static short indpat;

    public static short benec;

    public static int windcomp;

    /// <summary>
    /// Static struct whose benef and cbenef arrays are null until VITALE.Initialize is called.
    /// </summary>
    public static cartevitale VITALE;

    public static bool cbvcontratmodifie;

    public static bool cbvforcagecmu;

    public static bool cmuabandon;

    public static bool vitale_presente;

    public static bool enlecturevit;

    public static int CVcompteur;

    public static short gestionbrouillon;

    public static int CVetatpresence;

    public static int CVetattension;

    public static int currentAdrBeneficiaire = 0;

    /// <summary>
    /// Both reference dates start at DateTime.MinValue until assigned.
    /// </summary>
    public static System.DateTime date_de_reference_AMO;

    public static System.DateTime date_de_reference_AMC;

    /// <summary>
    /// Sets assure positions 0 to 6 and beneficiary positions 0 to 12, with the three COMPL names
    /// at 10, 11 and 12 inside the beneficiary block, plus block numbers 4 and 5 and read type 0.
    /// Names that only the 140 mapping uses, such as VITALE_ADRESSE2 or the VITALE_MUT_ names, are
    /// left untouched. VITALE_PRENOM is 2 in both mappings, but VITALE_QUALITE is 6 here and 13
    /// after the other loader.
    /// </summary>
    public static void chargerconstcommelirevitale()
    {
        structures_publiques_cartevitale.VITALE_TYPE_IDENTIFICATION = 0;
        structures_publiques_cartevitale.VITALE_NUMERO_IMMAT = 1;
        structures_publiques_cartevitale.VITALE_CLE_MATRICULE = 2;
        structures_publiques_cartevitale.VITALE_CODE_REGIME = 3;
        structures_publiques_cartevitale.VITALE_CAISSE_GESTIONNAIRE = 4;
        structures_publiques_cartevitale.VITALE_CENTRE_GESTIONNAIRE = 5;
        structures_publiques_cartevitale.VITALE_CODE_GESTION = 6;
        structures_publiques_cartevitale.VITALE_NOM_PATRO = 0;
        structures_publiques_cartevitale.VITALE_NOM_USUEL = 1;
        structures_publiques_cartevitale.VITALE_PRENOM = 2;
        structures_publiques_cartevitale.VITALE_ADRESSE = 3;
        structures_publiques_cartevitale.VITALE_DATE_NAISSANCE = 4;
        structures_publiques_cartevitale.VITALE_RANG_GEMELLAIRE = 5;
        structures_publiques_cartevitale.VITALE_QUALITE = 6;
        structures_publiques_cartevitale.VITALE_OUVERTURE_DROITS = 7;
        structures_publiques_cartevitale.VITALE_ALD = 8;
        structures_publiques_cartevitale.VITALE_SITUATION = 9;
        structures_publiques_cartevitale.VITALE_COMPL_MUTUELLE = 10;
        structures_publiques_cartevitale.VITALE_COMPL_OUVERTURE_DROITS = 11;
        structures_publiques_cartevitale.VITALE_COMPL_GARANTIES = 12;
        structures_publiques_cartevitale.VITALE_NO_BLOC_ASSURE = 4;
        structures_publiques_cartevitale.VITALE_NO_BLOC_BENEFICIAIRE = 5;
        structures_publiques_cartevitale.VITALE_TYPE_LECTURE = 0;
    }
    
    /// <summary>
    /// Lays out the assure block at positions 0 to 13, the beneficiary block at 0 to 17, the
    /// mutuelle block at 0 to 5, the period block at 0 to 1 and the complement block at 0 to 11,
    /// matching the FIELDS_COUNT constants. Shared names move: VITALE_NUMERO_IMMAT is 7 here
    /// against 1 in chargerconstcommelirevitale.
    /// </summary>
    public static void chargerconstcommedroitsvitaleunquarante()
    {
        structures_publiques_cartevitale.VITALE_TYPE_CARTE = 0;
        structures_publiques_cartevitale.VITALE_NUMERO_SERIE = 1;
        structures_publiques_cartevitale.VITALE_DATE_FIN_VALIDITE = 2;
        structures_publiques_cartevitale.VITALE_DONNEES_RUF1 = 3;
        structures_publiques_cartevitale.VITALE_DONNEES_RUF2 = 4;
        structures_publiques_cartevitale.VITALE_DONNEES_RUF = 5;
        structures_publiques_cartevitale.VITALE_TYPE_IDENTIFICATION = 6;
        structures_publiques_cartevitale.VITALE_NUMERO_IMMAT = 7;
        structures_publiques_cartevitale.VITALE_CLE_MATRICULE = 8;
        structures_publiques_cartevitale.VITALE_CODE_REGIME = 9;
        structures_publiques_cartevitale.VITALE_CAISSE_GESTIONNAIRE = 10;
        structures_publiques_cartevitale.VITALE_CENTRE_GESTIONNAIRE = 11;
        structures_publiques_cartevitale.VITALE_CODE_GESTION = 12;
        structures_publiques_cartevitale.VITALE_RUF_FAMILLE = 13;
        structures_publiques_cartevitale.VITALE_NOM_PATRO = 0;
        structures_publiques_cartevitale.VITALE_NOM_USUEL = 1;
        structures_publiques_cartevitale.VITALE_PRENOM = 2;
        structures_publiques_cartevitale.VITALE_ADRESSE = 3;
        structures_publiques_cartevitale.VITALE_ADRESSE2 = 4;
        structures_publiques_cartevitale.VITALE_ADRESSE3 = 5;
        structures_publiques_cartevitale.VITALE_ADRESSE4 = 6;
        structures_publiques_cartevitale.VITALE_ADRESSE5 = 7;
        structures_publiques_cartevitale.VITALE_NIR_CERTIFIE = 8;
        structures_publiques_cartevitale.VITALE_CLE_NIR_CERTIFIE = 9;
        structures_publiques_cartevitale.VITALE_DATE_NIR_CERTIFIE = 10;
        structures_publiques_cartevitale.VITALE_DATE_NAISSANCE = 11;
        structures_publiques_cartevitale.VITALE_RANG_GEMELLAIRE = 12;
        structures_publiques_cartevitale.VITALE_QUALITE = 13;
        structures_publiques_cartevitale.VITALE_SERVICE_AMO = 14;
        structures_publiques_cartevitale.VITALE_DEBUT_SERVICE_AMO = 15;
        structures_publiques_cartevitale.VITALE_FIN_SERVICE_AMO = 16;
        structures_publiques_cartevitale.VITALE_RUF_AMO = 17;
        // Unlike the other loader, which puts them at 12 and 11 inside the beneficiary block,
        // VITALE_COMPL_GARANTIES and VITALE_COMPL_OUVERTURE_DROITS drop to 0 here.
        structures_publiques_cartevitale.VITALE_COMPL_GARANTIES = 0;
        // These two get 999, while every other beneficiary position in this mapping lies between 0
        // and 17.
        structures_publiques_cartevitale.VITALE_NOMBRE_PERIODES_DROITS_AMO = 999;
        structures_publiques_cartevitale.VITALE_OUVERTURE_DROITS = 999;
        structures_publiques_cartevitale.VITALE_COMPL_OUVERTURE_DROITS = 0;
        // Block numbers equal ASSURE_TYPE and BENEFICIAIRE_TYPE, and the read type becomes 2
        // instead of 0.
        structures_publiques_cartevitale.VITALE_NO_BLOC_ASSURE = 101;
        structures_publiques_cartevitale.VITALE_NO_BLOC_BENEFICIAIRE = 104;
        structures_publiques_cartevitale.VITALE_TYPE_LECTURE = 2;
        structures_publiques_cartevitale.VITALE_MUT_IDENT = 0;
        structures_publiques_cartevitale.VITALE_MUT_GARANTIES = 1;
        structures_publiques_cartevitale.VITALE_MUT_INDICTRT = 2;
        structures_publiques_cartevitale.VITALE_MUT_TYPSERVSTS = 3;
        structures_publiques_cartevitale.VITALE_MUT_SERVICESSTS = 4;
        structures_publiques_cartevitale.VITALE_MUT_AIGUILLAGESTS = 5;
        // Counting starts again at 0 because these positions index the period block, which has
        // PERMUT_FIELDS_COUNT = 2 fields.
        structures_publiques_cartevitale.VITALE_MUT_DEBUTDROITS = 0;
        structures_publiques_cartevitale.VITALE_MUT_FINDROITS = 1;
        // Counting starts again at 0 for the complement block, whose twelve positions end at 11.
        structures_publiques_cartevitale.VITALE_COMPL_COMPB2 = 0;
        structures_publiques_cartevitale.VITALE_COMPL_COMPEDI = 1;
        structures_publiques_cartevitale.VITALE_COMPL_ADHERENT = 2;
        structures_publiques_cartevitale.VITALE_COMPL_INDICTRT = 3;
        structures_publiques_cartevitale.VITALE_COMPL_DEBUTVALID = 4;
        structures_publiques_cartevitale.VITALE_COMPL_FINVALID = 5;
        structures_publiques_cartevitale.VITALE_COMPL_ROUTAGE = 6;
        structures_publiques_cartevitale.VITALE_COMPL_IDENTHOTE = 7;
        structures_publiques_cartevitale.VITALE_COMPL_DOMAINE = 8;
        structures_publiques_cartevitale.VITALE_COMPL_AIGUILLAGESTS = 9;
        structures_publiques_cartevitale.VITALE_COMPL_TYPSERVSTS = 10;
        structures_publiques_cartevitale.VITALE_COMPL_SERVICESSTS = 11;
        structures_publiques_cartevitale.VITALE_RUF_DONNEESBENEF = 0;
    }

    /// <summary>
    /// Native export from lcc.DLL; the string goes through DllImport's default marshalling, and the
    /// three ints are passed by reference so the native function can write the counter, presence
    /// and tension values back.
    /// </summary>
    [DllImport("lcc.DLL", EntryPoint = "LireCompteurCarte")]
    extern public static int LireCompteurCarte(string NomRessourceLecteur, short NumCoupleur, ref int pValueCompteur, ref int pEtatPresence, ref int pEtatTension);
}
