using System;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;
using TLSi_AssertionLibrary;

/// <summary>
/// Settings and host objects shared by every part: the ini files and folders the host program
/// sets at start-up, and the host interface that shows messages and reads the CPS card.
/// </summary>
[StandardModule]
public static class structures_publiques_generales
{
    /// <summary>Path of the program's ini file (tcsoin.ini).</summary>
    public static string tcecini = "";
    /// <summary>Path of the ini file the options are read from.</summary>
    public static string Filenameini = "";
    /// <summary>Path of fisisv32.ini.</summary>
    public static string fisisv32ini = "";
    public static string cheminDossierServeur = "";
    public static string cheminRessourcesApplication = "";
    public static string nomApplication = "";
    /// <summary>1 while the program runs against the qualification (test) services.</summary>
    public static int encoursagrement;
    /// <summary>A setting of the program's ini file (tcecini); the default when it has none.</summary>
    public static string parametre(string section, string cle, string defaut)
    {
        string valeur = new string(' ', 255);
        return valeur.Substring(0, TraitementSydetiaCA.DeclareCS32.GetPrivateProfileString(section, cle, defaut, valeur, 255, tcecini));
    }

    /// <summary>Options passed to OpenRecordset.</summary>
    public static object dbOptions;
    /// <summary>The DMP document types (JDV_J66), loaded on first use.</summary>
    public static DMPLibrary.VIHF.Role[] typesDoc;

    /// <summary>The host's interface, set by the teleservices' initialiser_librairie.</summary>
    public static TLSI_Interface TLSI_librairie;

    /// <summary>The same host interface, under the name the DMP services use.</summary>
    public static TLSI_Interface MELDEREN_librairie
    {
        get { return TLSI_librairie; }
        set { TLSI_librairie = value; }
    }

    public struct infoPraticien
    {
        public int idPS;
        public string nomPs;
        public string prenomPs;
        public string identifiantFacturationPs;
        public string rppsPs;
        public string specialite;
        public string finess;
    }

    /// <summary>A message received by the host's mailbox.</summary>
    public class messageRecuCommun
    {
    }

    public static DMPLibrary.VIHF.Role[] typesProfessions;

    /// <summary>
    /// The role (code, code system, label) of a profession or know-how code, from the subject-role
    /// table (JDV_J65); null when the code is not in it.
    /// </summary>
    public static DMPLibrary.VIHF.Role getProfessionFromCode(string code)
    {
        if (typesProfessions == null)
            typesProfessions = DMPLibrary.Tools.Tables.chargerTable("JDV_J65-SubjectRole-DMP.xml");
        if (typesProfessions == null || code == null)
            return null;
        foreach (DMPLibrary.VIHF.Role r in typesProfessions)
        {
            if (r != null && r.code == code)
                return r;
        }
        return null;
    }
}

/// <summary>
/// Kind of message shown by the host's AfficherPopUp. The parts spell the kinds differently; each
/// spelling is kept as an alias of its kind.
/// </summary>
public enum PopupErreurType
{
    Information = 0,
    informaire = Information,
    PopupI = Information,
    TypeOk = 1,
    OK = TypeOk,
    Erreur = 2,
    type_erreur = Erreur,
    _2 = Erreur,
    Err = Erreur,
    error = Erreur,
    erreur_Valeur = Erreur,
    PopupErreur = Erreur,
    Popup_erreur_affiche_ok = Erreur,
    craoix = Erreur,
    ARRET_EMERGENCE = 3,
    Warning = 4,
    popAvertissement = Warning,
    IMPORTANT = Warning,
    Flash = Warning
}
