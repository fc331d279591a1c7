/*
 * Holds the data types and process-wide state shared by the service calls: declaration, invoice
 * and teleservice request records, national identity records with their own equality, status and
 * error enums, callback delegates, and switches for test generation. All state lives in public
 * static fields of a module class, so every caller reads and writes the same status and error
 * values, with no synchronization in this class. Identity records compare by a chosen subset of
 * their fields rather than by reference. An individual's comparison looks only at the first entry
 * of its identity history.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;

[StandardModule]
public static class Structures_publiques_services
{
    #region classe_publiques

    /// <summary>
    /// CERFA has value 0, so it is what an unassigned DeclarationType field holds.
    /// </summary>
    public enum DeclarationType
    {
        CERFA = 0,
        TELESERVICE = 1
    }

    public class MTstructure
    {
        public string code;
        public string message;
        public DateTime temps;
        public string nirBeneficiaire;
        public string cleBeneficiaire;
        public string dateBeneficiaire;
        public string rangBeneficiaire;
        public string idRPPS;
        public string idAdeli;
        public string idPsam;
        public string Nom;
        public string Prenom;
        public string Telecom;
        public string numAddresse;
        public string typeVoie;
        public string nomVoie;
        public string codePostal;
        public string commune;
        public string pays;
        public string complement;
        public string repetition;
    }

    public class DeclarationMT
    {
        // ========================================
        //                     En tete
        // ========================================
        public DateTime temps;
        public string numDeclaration;


        // ========================================
        //                     Adhérent
        // ========================================
        public string grandRegime;
        public string codeOrganisme;
        public string nomOrganisme;
        /// <summary>
        /// Left unassigned, this is CERFA, the enum's zero value.
        /// </summary>
        public DeclarationType typeDeclaration;

        // ========================================
        //                     Bénéficiaire
        // ========================================
        public string nom;
        public string prenom;
        public string NIR;
        public DateTime dateNaissance;
    }

    public class FactureAPCV
    {
        public DateTime dateFacture;
        public string numeroFacture;
        /// <summary>
        /// Unlike the other strings here, this one starts as an empty string rather than null.
        /// </summary>
        public string numeroAMC = "";
        public decimal montantFacture;
        public decimal montantPaye;
        public byte[] donneeFSE;
        public byte[] donneeDRE;
        /// <summary>
        /// Not initialized, so it is null until a caller assigns a list.
        /// </summary>
        public List<Tuple<string, double, DateTime>> prest;
    }

    public class AppelTeleserviceStructure
    {
        public string nom_usuel = "";
        public string nom_patro = ""; //Nom de patronymie, facultatif dans la cinématique
        public string nirAssure = ""; //13 chiffres numériques obligatoire sauf en lecture CPE
        public string cle_nir_assure = ""; //Obligatoire en absence de carte vitale, cette clé étant contenue dans la puce. Sinon recalcul automatique
        public string dateNaissance = ""; //format "yyyy-MM-dd" obligatoire sauf en lecture CPE
        /// <summary>
        /// DateTime.Today is read when each instance is created, so an object kept past midnight
        /// keeps the earlier day.
        /// </summary>
        public DateTime dateReference = DateTime.Today; //format "yyyy-MM-dd" sauf en cas d'enquete historique. En dehors de lecture CPE, cela doit être à la date d'ouverture de droits
        public string regime = "";
        public string code_caisse = "";
        public string code_centre = "";
        public string rang = "";
        public string numserie_vitale = "";
        public string nir_beneficiaire = ""; //Si vide alors il est pris pour bénéficiaire
        public string cle_nir_beneficiaire = "";
        public string date_certification = "";
        public string nom_medecin = "";
        public string prenom_medecin = "";
        public string prenom_beneficiare = "";
        public bool useVitale;
        public object synchronizingObject;
        public bool synchrone;
        public bool forcerAppelDuService;

        /// <summary>
        /// Méthode qui sera appelée en fin d'appel de téléservice
        /// </summary>
        public BasicCallbackMethode callbackSpecifique;
    }

    public struct SSVBloc
    {
        public int Type;
        public string[] Fields;
        public int FieldsCount;
    }

    public class INS
    {
        public string num_identifiant;
        public string cle;
        public string OID;
        public statutIdentite statut;
        public DateTime dateVerif;


        /// <summary>
        /// Two INS match when cle, num_identifiant and OID match; statut and dateVerif are ignored,
        /// so one identifier with different verification status or date is still equal. The
        /// argument must be an INS, and all three fields on this instance must be non-null, or the
        /// cast or the Equals call throws.
        /// </summary>
        public override bool Equals(object obj)
        {
            return cle.Equals(((INS)obj).cle) && num_identifiant.Equals(((INS)obj).num_identifiant) && OID.Equals(((INS)obj).OID);
        }
    }

    /// <summary>
    /// Values are explicit and not contiguous: no member has the value 2.
    /// </summary>
    public enum statutIdentite
    {
        Recuperee = 4,
        Validee = 3,
        Qualifiee = 1,
        Provisoire = 0,
        Douteuse = -1,
        Fictive = -2,
        Homonyme = -3,
        RecupereeNonVerifiee = -4,
        FICTIVE_A_CONFIRMER = -5,
        TRAIT_DONNEES_HORS_RPPS = -6
    }
    public class INDIVIDU_INS
    {
        public string code;
        public string libelle;
        public string nom_naissance;
        public string prenom;
        public string prenoms;
        public string sexe;
        public string DateNaissance;
        public string LieuNaissance;
        public string NirIndividu;
        public string TypeValidation;
        /// <summary>
        /// Starts as an empty list, so Equals can read its Count without a null check on this side.
        /// </summary>
        public List<INS> ins_histo = new List<INS>();
        public string nom_utilise = "";

        /// <summary>
        /// Compares birth name, given names, birthplace, sex, NIR and validation type with string
        /// equality. code, libelle, prenom, DateNaissance and nom_utilise play no part. The
        /// argument is cast without a type check, so it must be an INDIVIDU_INS.
        /// </summary>
        public override bool Equals(object indiv)
        {
            if (nom_naissance == ((INDIVIDU_INS)indiv).nom_naissance && prenoms == ((INDIVIDU_INS)indiv).prenoms && LieuNaissance == ((INDIVIDU_INS)indiv).LieuNaissance && sexe == ((INDIVIDU_INS)indiv).sexe && NirIndividu == ((INDIVIDU_INS)indiv).NirIndividu && TypeValidation == ((INDIVIDU_INS)indiv).TypeValidation)
            {
                // Returns false when exactly one side has an empty history. The non-short-circuit
                // operators are harmless here because each operand only reads a Count.
                if ((ins_histo.Count == 0 & ((INDIVIDU_INS)indiv).ins_histo.Count != 0) | (ins_histo.Count != 0 & ((INDIVIDU_INS)indiv).ins_histo.Count == 0))
                    return false;
                if (ins_histo.Count == 0 & ((INDIVIDU_INS)indiv).ins_histo.Count == 0)
                    return true;
                // Only the first history entry is compared. For example, histories [A, B] and [A,
                // C] count as equal because both start with A.
                return ins_histo[0].Equals(((INDIVIDU_INS)indiv).ins_histo[0]);
            }
            else
                return false;
        }
    }

    // Types of the DMP host contract (Teleservice_interface_acces_dmp).
    public enum teleservice
    {
    }

    public enum DMP_PATIENT_ETAT
    {
    }

    public enum TypeInsTrouver
    {
    }

    public class USER_DMP_PUBLIC
    {
    }

    public class HDS
    {
    }

    public class ClasseDocument
    {
    }

    public class GET_DOC
    {
    }

    public class response
    {
    }

    #endregion
    //** Statut MT ***************************************

    public enum statutIMTResult
    {
        /// <summary>
        /// These explicit values do not line up with statutIMTType: EnErreur is 0 here but 1 there,
        /// so converting between the two by integer gives the wrong member.
        /// </summary>
        EnErreur = 0,
        MédecinTrouvé = 1,
        MédecinNonTrouvé = 2
    }

    /// <summary>
    /// Implicit values start at 0, so NonLancé is the default of an unassigned field.
    /// </summary>
    public enum statutIMTType
    {
        NonLancé,
        EnErreur,
        EnCoursDExecution,
        MédecinTrouvé,
        MédecinNonTrouvé,
        ERREUR_INCONNUE
    }

    public enum imtErreurType
    {
        ErreurDeCommunication,
        ValeurInconnueRetournée,
        Inconnue
    }

    public enum adrErreurType
    {
        ErreurDeCommunication,
        ValeurInconnueRetournée
    }

    public enum statutAdrType
    {
        NonLancé,
        EnCoursDExecution,
        EnErreur,
        EnOpposition,
        EnChoixUtilisateur,
        RefuséParUtilisateur,
        Succès,
        PAS_D_ASSERTION_DISPONIBLE
    }



    //** Delegates ***************************************
    public delegate void BasicCallbackMethode();

    public delegate void StringCallbackMethode(string arg);
    public delegate void DMTPrintCallBack(DeclarationMT declaration);

    //** Constantes relatives aux Messages d'Erreurs ***************************************
    public static imtErreurType erreurIMT;
    /// <summary>
    /// Starts as null, as does texteErreurADR, until an error is recorded; the two error-type
    /// fields start at ErreurDeCommunication, their zero value.
    /// </summary>
    public static string texteErreurIMT;
    public static adrErreurType erreurAdr;
    public static string texteErreurADR;

    //** Constantes relatives à l'état du service web ***************************************
    public static statutAdrType statutAdr;
    /// <summary>
    /// Before any call this reads EnErreur, the zero value, while statutIMT_exec reads NonLancé.
    /// Check the execution status before trusting the result.
    /// </summary>
    public static statutIMTResult statutIMT_result;
    public static statutIMTType statutIMT_exec;
    /// <summary>
    /// Holds DateTime.MinValue until assigned.
    /// </summary>
    public static DateTime dateModeSansEnvoiPourGenerationDeTest;

    //***Paramètres pour la destination de l'imprimante lors d'impression
    public static string destinataireDocument = "";
    public static string typeDocument = "";


    //Titre de priorité sur la CNI et Passeport :
    // 3 : maximal
    // 2 : Titre de séjour
    // 1 Tous les autres documents
    public static List<string> titreIdentite = new List<string>(new[] { "CNI:3", "Passeport:3", "APCV:3", "Titre de séjour:2", "Livret de Famille:2", "Autres:1" });

    /// <summary>
    /// Both test switches start false and are static, so setting one affects every caller in the
    /// process until it is cleared.
    /// </summary>
    public static bool modeSansEnvoiPourGenerationDeTest = false;
    public static bool modeEchecPourGenerationDeTest = false;
}
