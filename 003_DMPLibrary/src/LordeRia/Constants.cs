/*
 * Fixed values for a French-language library: interface texts, dialog and icon resource ids,
 * resource type and flag numbers, a function-code enum and version parts. None of it holds state.
 * Each const is copied into the calling code when that code is compiled, so changing a value here
 * only reaches other assemblies once they are rebuilt.
 */
using System;

namespace LordeRia
{
    /// <summary>
    /// User-facing messages and captions. The three error prefixes FISISV_RSSERR,
    /// FISISV_INTERNETERR and FISISV_WANADOOERR hold identical text, so printed output alone cannot
    /// show which one was used.
    /// </summary>
    public static class Chaines
    {
        public const String IDR_MAINFRAME = "FISI/SV - Copyright FISI 1997 -";
        public const String IDR_TITLE = "Bibliothèque SESAM-Vitale - [FISISV]";
        public const String MSG_NOSIMUL = "La bibliothèque FISISV installée sur votre poste n'est pas une version de simulation.";
        public const String SSVERR_ENTETE = "ERREUR : ";
        public const String SSVERR_TITLE = "Bibliothèque SESAM-Vitale - [FISISV32.DLL]";
        public const String FISISV_ERR = "ERREUR INTERNE ";
        public const String MSG_CONFIRMLOAD = "Voulez-vous commencer le chargement de l'application dans le lecteur ?";
        public const String FISISV_RSSERR = "Erreur dans la fonction ";
        public const String FISISV_INTERNETERR = "Erreur dans la fonction ";
        public const String FISISV_WANADOOERR = "Erreur dans la fonction ";
    }

    /// <summary>
    /// Dialog ids continue after icon id 101. Icons.IDR_MAINFRAME is a number while
    /// Chaines.IDR_MAINFRAME is text, so always qualify the name with its class.
    /// </summary>
    public static class Dialogs
    {
        public const Int32 IDD_CONFIG = 102;
        public const Int32 IDD_PASSWORD = 103;
        public const Int32 IDD_WANADOO1 = 104;
    }

    public static class Icons
    {
        public const Int32 IDR_MAINFRAME = 101;
    }


    public static class OtherConstants
    {
        public const Int32 IDC_DEBUGDISPLAY = 1001;
        /// <summary>
        /// In the Win32 resource convention, -1 marks a control that has no id of its own.
        /// </summary>
        public const Int32 IDC_STATIC = -1;
    }

    public static class ResourceFlags
    {
        public const UInt32 DISCARDABLE = 0x0001;
        /// <summary>
        /// 1036 (0x040C) is the Windows locale id for French (France).
        /// </summary>
        public const UInt32 LANG_FRENCH = 1036;
    }

    public static class ResourceStrings
    {
        public const String CONFIG_DIALOG_CAPTION = "FISISV.DLL - Configuration simulation";
        public const String PASSWORD_DIALOG_CAPTION = "Connexion au serveur de messagerie";
        public const String WANADOO_DIALOG_CAPTION = "Connexion au réseau Wanadoo Santé";
    }

    public static class ResourceTypes
    {
        /// <summary>
        /// These match the Win32 RT_ICON, RT_DIALOG and RT_VERSION resource type numbers.
        /// </summary>
        public const UInt32 RT_ICON = 3;
        public const UInt32 RT_DIALOG = 5;
        public const UInt32 RT_VERSION = 16;
    }

    /// <summary>
    /// Members start at 1, so default(SRTFonction), which is 0, names no member.
    /// </summary>
    public enum SRTFonction
    {
        CONSULTERDONNEE = 1,
        MODIFIERDONNEE = 2,
        ANNULERMODIFICATION = 3,
        CONTROLERDONNEES = 4,
        APPLIQUERREGLE = 5,
        CONTROLECOMPLET = 6
    }

    public static class VersionInfo
    {
        /// <summary>
        /// Version 3.70 stored as a major part and a minor part. File and product versions are the
        /// same.
        /// </summary>
        public const Int32 FILEVERSION_MAJ = 3;
        public const Int32 FILEVERSION_MIN = 70;
        public const Int32 PRODUCTVERSION_MAJ = 3;
        public const Int32 PRODUCTVERSION_MIN = 70;
    }
}
