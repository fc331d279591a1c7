/*
 * Keeps the state read from a CPS card and the checks applied to it. lireBlocsCarteCPS uses a
 * native reader to fill bloc1cps with the card's first block and situcps with up to eleven
 * situation blocks. estCarteCentreDeSante then compares one situation's fields, found through the
 * CPS_* position constants, with fixed codes. verifspecialitevalide and estSpecialiteValide accept
 * or refuse a specialty code and show a popup when they refuse. initialiserCCM makes sure a CCM
 * process is running and starts one from one of two install folders if needed. The read has to run
 * before the centre test, because the test reads the blocks it fills.
 */
using System;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TraitementSydetiaCA;

[StandardModule]
public static class structures_publiques_cps
{
    
    public static string codepin;
    
    public static bool codepinOK = false;
    
    public static int nbSituations;
    
    public static Structures_publiques_services.SSVBloc bloc1cps;
    
    public static Structures_publiques_services.SSVBloc bloc1cps2;
    
    public static short situec2;
    
    public static bool cpspresente = false;
    
    public static int identtableprat;
    
    public static short moderemplacement;
    
    public static string identremplacant;
    
    public static string cleidentremplacant;
    
    public static string identremplace;
    
    public static string speremplace;
    
    public static string cleidentremplace;
    
    public static string identNatRemplace;

    public static bool modecentredesante = false;

    public static bool enlecturecps = false;

    public static short enlecturecps2 = 0;

    public static bool gestionCCAM;

    public static bool gestionNGAP;

    public static bool gestionExecutant;

    public static short ecccps;

    /// <summary>
    /// The situation the card's reading is at: it ends one past the last situation read.
    /// </summary>
    public static int indbcps;

    /// <summary>
    /// A new instance has every flag false, every int 0 and caisseexecutant null.
    /// </summary>
    public class optionsPraticienStr
    {
        

        public bool gestionCCAM;
        

        public bool gestionNGAP;
        

        public bool utilisationSTS;
        

        public bool stsassistanceauto;
        

        public bool stsaffichageinformation;
        

        public bool gestionexecutant;
        

        public string caisseexecutant;
        

        public int detailoptionRechCCAM;
        

        public int detailcadrerechccam;
        

        public int defautcodeactivite;
        

        public int defautcodephase;
    }
    
    /// <summary>
    /// Only Metropole has an explicit value, 0; Antilles, Guyane_Reunion and Mayotte follow as 1, 2
    /// and 3.
    /// </summary>
    public enum eTarifsOutreMer
    {
        
        Metropole = 0,
        
        Antilles,
        
        Guyane_Reunion,
        
        Mayotte,
    }
    
    /// <summary>
    /// With explicit values 0 to 3, NonDefini is what an unassigned optionCoordination field holds.
    /// </summary>
    public enum etypeOptionCoordination
    {
        
        NonDefini = 0,
        
        Aucun = 1,
        
        Optam = 2,
        
        OptamCo = 3,
    }
    
    /// <summary>
    /// In a default value of this struct, optionCoordination is NonDefini, tarifsOutreMer is
    /// Metropole, the bools are false and every string is null.
    /// </summary>
    public struct optionsPraticien
    {
        

        public string idPs;
        

        public string nomPs;
        

        public string prenomPs;
        

        public string codeCivilite;
        

        public string noIdentFact;
        

        public string cleIdentFact;
        

        public string codeConventionnel;
        

        public string specialite;
        

        public string zoneTarifaire;
        

        public string zoneIk;
        

        public string agrement1;
        

        public string agrement2;
        

        public string agrement3;
        

        public bool depassementCMU;
        

        public bool referent;
        

        public string motDePasse;
        

        public string telephone;
        

        public string mail;
        

        public structures_publiques_cps.etypeOptionCoordination optionCoordination;
        

        public string dateGeneralisteNouveau;
        

        public string dateZoneSousMedicalisee;
        

        public structures_publiques_cps.eTarifsOutreMer tarifsOutreMer;
        

        public string caisseexecutant;
        

        public bool desactive;
    }
    
    /// <summary>
    /// NonDefini is 0, and the other seven members take 1 to 7 in declaration order.
    /// </summary>
    public enum typeCps
    {
        
        NonDefini = 0,
        
        Prescripteur,
        
        Auxiliaire,
        
        Biologiste,
        
        Pharmacien,
        
        cps_titulaire_accessoire,
        
        HORLIGNE_1,
        
        CPS_SERVICE,
    }
    
    /// <summary>
    /// Returns true only when all seven tests pass. The situation must have specialty "99", tariff
    /// zone "99", convention "9" and IK zone "09", the third character of its billing ident must be
    /// "0", and its replaced ident must be blank after trimming; the card name in bloc1cps must
    /// also be non-empty. The comparisons are exact, so "9 " does not equal "9". The situation
    /// argument indexes situcps directly, and lireBlocsCarteCPS stores situations from index 1.
    /// </summary>
    public static bool estCarteCentreDeSante(short situation)
    {
        bool estCentreDeSante;
        // Strings.Mid counts from 1, so for "123456789" Mid(..., 3, 1) gives "3".
        if (structures_publiques_cps.situcps[situation].Fields[CPS_CODE_SPECIALITE] == "99" && structures_publiques_cps.situcps[situation].Fields[CPS_ZONE_TARIFAIRE] == "99" && structures_publiques_cps.situcps[situation].Fields[CPS_CODE_CONVENTION] == "9" && structures_publiques_cps.situcps[situation].Fields[CPS_ZONE_IK] == "09" && Strings.Mid(structures_publiques_cps.situcps[situation].Fields[CPS_IDENT_FACTURATION], 3, 1) == "0" && Strings.Trim(structures_publiques_cps.situcps[situation].Fields[CPS_IDENT_REMPLACE]) == "" && structures_publiques_cps.bloc1cps.Fields[CPS_NOM] != "")
        {
            estCentreDeSante = true;
        }
        else
        {
            estCentreDeSante = false;
        }
        return estCentreDeSante;
    }

    public static bool carte_de_test = false;

    /// <summary>
    /// The array has 12 slots, 0 to 11, because lireBlocsCarteCPS writes up to index numSituation + 1,
    /// which reaches 11.
    /// </summary>
    public static Structures_publiques_services.SSVBloc[] situcps = new Structures_publiques_services.SSVBloc[12];

    public static Structures_publiques_services.SSVBloc[] situcps2 = new Structures_publiques_services.SSVBloc[11];

    public static short situec = 0;

    public static bool ccmLance = false;

    public static bool annuleCPS = false;

    /// <summary>
    /// Reads the card's first block into bloc1cps and then situations 1 to 11 into the same indexes
    /// of situcps, and returns through nbSituation how far the loop got. Each call of the native
    /// reader gets a new buffer of 64000 spaces, matching the size passed as its last argument.
    /// </summary>
    public static void lireBlocsCarteCPS(ref int nbSituation)
    {
        // Fields is cleared first, so if the first read does not return 1, bloc1cps has null
        // Fields instead of the previous card's data.
        structures_publiques_cps.bloc1cps.Fields = null;
        int retour;
        string ssvBuffer = new string(' ', 64000);
        // Index 0 asks for the card's first block, and only a return of 1 is taken as a success.
        retour = LordeRia.CDC120.FISISV_RecupStruct(0, ref ssvBuffer, 64000);
        if (retour == 1)
        {
            structures_publiques_cps.bloc1cps = LordeRia.Tools.SSVBuffer2Bloc(ssvBuffer);
            // Index 2 is the CPS_NUMERO_IDENT position; when its first two characters are "99",
            // carte_de_test becomes true, and this method never sets it back to false.
            if (Strings.Left(structures_publiques_cps.bloc1cps.Fields[2], 2) == "99")
            {
                structures_publiques_cps.carte_de_test = true;
            }
        }
        short numSituation = 0;
        // numSituation goes from 0 to 10 and requests numSituation + 1, so situations 1 to 11 land
        // in situcps[1] to situcps[11] and slot 0 is never written.
        for (; numSituation <= 10; numSituation++)
        {
            ssvBuffer = new string(' ', 64000);
            retour = LordeRia.CDC120.FISISV_RecupStruct(numSituation + 1, ref ssvBuffer, 64000);
            // A return of 2 stores the block; any other non-negative code leaves that slot as it
            // was and moves on, and a negative code ends the loop.
            if (retour == 2)
            {
                structures_publiques_cps.situcps[numSituation + 1] = LordeRia.Tools.SSVBuffer2Bloc(ssvBuffer);
            }
            else if (retour < 0)
            {
                break;
            }
        }

        // Gives 11 when the loop runs to its end, or otherwise the index at which it stopped: if
        // the request for situation 3 (numSituation 2) returns a negative value, nbSituation is 2.
        nbSituation = numSituation;
    }
    
    /// <summary>
    /// Specialties 30, 38, 39, 40, 50 and 51 show a popup and return false, unless
    /// Declare32Struct.testCNDA is set, in which case the popup differs and the result stays true.
    /// 99 is always refused, and any other code returns true with no popup: 50 without testCNDA
    /// gives false, and 12 gives true. The ref parameter is never changed.
    /// </summary>
    public static bool verifspecialitevalide(ref int specialite)
    {
        bool verifspecialitevalide = true;
        // The non-short-circuit | evaluates every comparison, but the result is the same as with
        // ||.
        if (specialite == 38 | specialite == 39 | specialite == 40 | specialite == 50 | specialite == 30 | specialite == 51)
        {
            if (Declare32Struct.testCNDA)
            {
                structures_publiques_generales.MELDEREN_librairie.AfficherPopUp("Le logiciel TransCAM n'est pas encore agréé pour votre spécialité" + Strings.Chr(10).ToString() + Strings.Chr(13).ToString() + "Vous ne pouvez pas utiliser cette carte CPS" + Strings.Chr(10).ToString() + Strings.Chr(13).ToString() + "Mais comme vous êtes le CNDA on accepte quand même", PopupErreurType.Erreur);
            }
            else
            {
                structures_publiques_generales.MELDEREN_librairie.AfficherPopUp("Le logiciel TransCAM n'est pas encore agréé pour votre spécialité" + Strings.Chr(10).ToString() + Strings.Chr(13).ToString() + "Vous ne pouvez pas utiliser cette carte CPS", PopupErreurType.Erreur);
                verifspecialitevalide = false;
            }
        }
        // Checked even when testCNDA is set, so 99 can never pass this method.
        if (specialite == 99)
        {
            structures_publiques_generales.MELDEREN_librairie.AfficherPopUp("Spécialité 99 : Vous etes soit remplacant soit Centre de santé mais vous ne devriez pas passer par là ... " + Strings.Chr(10).ToString() + Strings.Chr(13).ToString() + "Vous ne pouvez pas utiliser cette carte CPS", PopupErreurType.Erreur);
            verifspecialitevalide = false;
        }
        return verifspecialitevalide;
    }
    
    /// <summary>
    /// Together with verifspecialitevalide, specialty 99 is accepted exactly when pourRemplacant is
    /// true: (99, true) gives true, (99, false) gives false through the 99 check below, and (12,
    /// true) gives false with a popup.
    /// </summary>
    public static bool estSpecialiteValide(int codeSpecialite, bool pourRemplacant)
    {
        bool estSpecialiteValide;
        if (pourRemplacant)
        { // Si on est en mode remplacement
            if (codeSpecialite != 99)
            { // Seule la spécialité 99 «mode remplacant» est acceptée
                estSpecialiteValide = false;
                structures_publiques_generales.MELDEREN_librairie.AfficherPopUp("Spécialité " + codeSpecialite.ToString() + " vous devez être spécialité 99 pour le mode remplacant", PopupErreurType.Erreur);
            }
            else
            {
                estSpecialiteValide = true;
            }
        } // Si on n'est pas en mode remplacement
        else
        {
            estSpecialiteValide = verifspecialitevalide(ref codeSpecialite);
        }
        return estSpecialiteValide;
    }

    /// <summary>
    /// ccmLance is reset first, so it reflects only this call. It ends true if a process named CCM
    /// is already running or if one is started here, and false otherwise.
    /// </summary>
    public static void initialiserCCM(bool AfficherMessage = false)
    {
        structures_publiques_cps.ccmLance = false;
        // GetProcessesByName takes the name without the .exe extension.
        if (Process.GetProcessesByName("CCM").Length != 0)
        {
            structures_publiques_cps.ccmLance = true;
        }
        if (structures_publiques_cps.ccmLance == false)
        {
            var exProc = new Process();
            // The Program Files path is tried first, then the Program Files (x86) path, and the
            // first file that exists is used.
            var exFile = @"C:\Program Files\santesocial\CPS\CCM.exe";
            if (System.IO.File.Exists(exFile))
            {
                exProc.StartInfo.FileName = exFile;
            }
            else
            {
                exFile = @"C:\Program Files (x86)\santesocial\CPS\CCM.exe";
                if (System.IO.File.Exists(exFile))
                {
                    exProc.StartInfo.FileName = exFile;
                }
            }
            // An unset ProcessStartInfo.FileName is an empty string, so a length of 0 means
            // neither path exists.
            if (exProc.StartInfo.FileName.Length > 0)
            {
                exProc.Start();
                structures_publiques_cps.ccmLance = true;
            }
            else if (AfficherMessage)
            {
                structures_publiques_generales.MELDEREN_librairie.AfficherPopUp("Impossible de lancer CCM", PopupErreurType.Erreur);
            }
        }
    }

    /// <summary>
    /// Positions 0 to 7 index fields of the card's first block, bloc1cps, as estCarteCentreDeSante
    /// does with CPS_NOM.
    /// </summary>
    public const short CPS_TYPE_CARTE = 0;
    public const short CPS_TYPE_IDENT = 1;
    public const short CPS_NUMERO_IDENT = 2;
    public const short CPS_CLE_IDENT = 3;
    public const short CPS_CIVILITE = 4;
    public const short CPS_NOM = 5;
    public const short CPS_PRENOM = 6;
    public const short CPS_CATEGORIE = 7;
    /// <summary>
    /// Positions 0 to 20 index fields of one situation block in situcps; the values overlap with
    /// the first group, so using a constant on the wrong block reads a different field.
    /// </summary>
    public const short CPS_NUMERO_SITUATION = 0;
    public const short CPS_MODE_EXERCICE = 1;
    public const short CPS_STATUT_EXERCICE = 2;
    public const short CPS_SECTEUR_ACTIVITE = 3;
    public const short CPS_TYPE_IDENT_STRUCTURE = 4;
    public const short CPS_IDENT_STRUCTURE = 5;
    public const short CPS_CLE_IDENT_STRUCTURE = 6;
    public const short CPS_RAISON_SOCIALE_STRUCTURE = 7;
    public const short CPS_IDENT_FACTURATION = 8;
    public const short CPS_CLE_IDENT_FACTURATION = 9;
    public const short CPS_IDENT_REMPLACE = 10;
    public const short CPS_CLE_IDENT_REMPLACE = 11;
    public const short CPS_CODE_CONVENTION = 12;
    public const short CPS_CODE_SPECIALITE = 13;
    public const short CPS_ZONE_TARIFAIRE = 14;
    public const short CPS_ZONE_IK = 15;
    public const short CPS_AGREMENT1 = 16;
    public const short CPS_AGREMENT2 = 17;
    public const short CPS_AGREMENT3 = 18;
    public const short CPS_HABILITATION_FSE = 19;
    public const short CPS_HABILITATION_LOT = 20;


}
