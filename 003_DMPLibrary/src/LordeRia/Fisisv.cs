/*
 * Holds the process-wide state shared by the SRT, STS and SSV wrappers: library handles,
 * configuration paths read from the fisisv32 ini file, the output bloc list and the current input
 * zones. InitInstance must succeed before the wrappers are used. It reads the Sesamini and repdll
 * options, checks that the DLL directory contains the expected specification version, and
 * initialises the libraries through CDC120.FISISV_InitLIB. The remaining methods get, set or clear
 * static fields, so every caller sees and replaces the same single instance of each zone.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Windows;
using TraitementSydetiaCA;

namespace LordeRia
{
    internal static class Fisisv
    {

        //Liste de structures en entrée et sortie
        private static List<Databloc> m_Struct; //liste des structures d'entrées/sorties
        private static int m_StructCount; //longueur de la liste des structures d'entrées/sorties
        private static CFse m_Fse; // Fse remonté par la cigarette
        private static CLot m_Lot; // Lot remonté par la cigarette
        private static Databloc m_Databloc; // Databloc remonté par la cigarette
        /// <summary>
        /// Each input zone stays null until the matching CommencerZoneEntree runs, and the wrappers
        /// treat null as a call-sequence error.
        /// </summary>
        private static DatablocArray m_EntreeSRT; // Databloc d'entrée SRT
        private static DatablocArray m_EntreeSTS; // Databloc d'entrée STS
        private static DatablocArray m_EntreeTLA; // Databloc d'entrée TLA

        //Initialisation de la libraire
        public static bool initialise = false;

        //Adresse des librairies
        public static nint hDll_SRT;
        public static nint hDll_STS;
        public static nint hDll_SSV;

        //Chemin et repertoire d'execution de THERA
        public static string repdll = "";
        public static string sesamini = "";

        //Constantes
        public const string versionCDC = "1.40.14";
        public const string CPT_LIBSSV = "SSVW32.dll";   //  Services d'accès aux ressources
        public const string CPT_LIBSTS = "STSW32.dll";   //  Services Telesante
        public const string CPT_LIBSRT = "SRTW32.dll";   //  Service de Tarification
        public const string CPT_VERSIONSTR = "Version 4.00/32 bits";
        public const int CPT_VERSION = 40000;

        public const string SIMUL_SECTION = "Simulation";
        public const string OPTIONS_SECTION = "Options";

        /// <summary>
        /// Its length sets the minimum group size checked by the CompleterZoneEntree methods.
        /// </summary>
        public const string FISISV_SEPAR = "<#F>";

        public const int TYPE_CARTEVITALE = 0;
        public const int TYPE_CARTEPS = 1;
        /// <summary>
        /// Buffer size for the ini string reads; GetPrivateProfileString writes at most this many
        /// characters.
        /// </summary>
        public const int LONG_RESSOURCE = 255;
        public const int LONG_CODEPORTEURPS = 13;


        public const int DEF_MAX_64K_BLOCS = 30;

        public enum RET : int
        {
            OK = 0,
            INVALID_BUFFER_SIZE = -1,
            BUFFER_TOO_SMALL = -2,
            INVALID_BLOC_LENGTH = -3,
            INVALIDSTRUCTINDEX = -4,
            BADSEQUENCE = -5,
            BAD_STRUCTTYPE = -6,
            BAD_STRUCT = -7,
            BLOC_TOO_BIG = -8,
            BAD_ZLIB_REFERENCE = -9,
            ERR_ZLIB_ZIP = -10,
            ERR_ZLIB_UNZIP = -11,
            CONTROLE_NOK = -99,
        }

        public static bool InitInstance()
        {
            if (initialise == true)
            {
                return true;
            }
            //VB6 : Randomize()
            new System.Random();

            //Initialisation des variables
            m_Struct = new List<Databloc>();
            // ClearStruct walks m_Struct, so the list has to exist before this call; every later
            // ClearStruct or AddStruct relies on InitInstance having created it.
            ClearStruct();

            long iRetour;
            string lpBuffer = new string(' ', LONG_RESSOURCE);
            // i is the number of characters written, so Substring keeps only the value; when
            // Sesamini is missing, the default path is used.
            int i = DeclareCS32.GetPrivateProfileString(OPTIONS_SECTION, "Sesamini", "c:\\windows\\sesam.ini", lpBuffer, LONG_RESSOURCE, structures_publiques_generales.fisisv32ini);
            sesamini = lpBuffer.Substring(0, i);

            i = DeclareCS32.GetPrivateProfileString(OPTIONS_SECTION, "repdll", "", lpBuffer, LONG_RESSOURCE, structures_publiques_generales.fisisv32ini);
            repdll = lpBuffer.Substring(0, i);

            // A trailing backslash is added so library names can be appended directly, for example
            // C:\x becomes C:\x\ and then C:\x\SRTW32.dll.
            if (!string.IsNullOrEmpty(repdll))
            {
                repdll += "\\";
            }

            // An empty repdll also fails this check, since it cannot contain the version string.
            if (!repdll.Contains(versionCDC))
            {
                string msg = "Erreur version du cahier des charges incorrect : version attendue = " + versionCDC + ", repdll = " + repdll;
                Tools.printLog(msg);
                structures_publiques_generales.TLSI_librairie.AfficherPopUp(msg, PopupErreurType.Erreur, "");
                return false;
            }

            iRetour = CDC120.FISISV_InitLIB();
            Tools.printLog("Erreur retournée par init lib SSV : " + iRetour.ToString());
            // Both 0 and 0xFF22 are treated as success; any other code is logged, shown in a popup
            // and leaves initialise false.
            if (iRetour != 0 && iRetour != 0xFF22)
            {
                string msg = "Erreur dans la fonction FISISV_InitLIB : " + iRetour.ToString() + "\nImpossible d'initialiser la librairie";
                Tools.printLog(msg);
                structures_publiques_generales.TLSI_librairie.AfficherPopUp(msg, PopupErreurType.Erreur, "");
                return false;
            }

            initialise = true;

            return true;

        }

        public static void ClearEntreeSRT()
        {
            // Clearing only drops the reference; the blocs in the zone are not disposed here.
            if (m_EntreeSRT != null)
            {
                m_EntreeSRT = null;
            }
        }

        public static DatablocArray GetEntreeSRT()
        {
            return m_EntreeSRT;
        }

        public static void AddEntreeSRT(DatablocArray db)
        {
            m_EntreeSRT = db;
        }

        public static void ClearStruct()
        {
            // Each bloc that implements IDisposable is disposed before the list is emptied, and
            // null entries are skipped.
            for (int i = 0; i < m_Struct.Count; i++)
            {
                if (m_Struct[i] != null)
                {
                    if (m_Struct[i] is IDisposable obj)
                    {
                        obj.Dispose();
                    }
                }
            }
            m_Struct.Clear();
            m_StructCount = 0;
        }

        public static Databloc GetStruct(int index)
        {
            Databloc returnValue = null;
            // Only the upper bound is checked: an index at or beyond Count returns null, for
            // example index 3 when there are 3 entries.
            if (index < m_Struct.Count)
            {
                returnValue = m_Struct[index];
            }
            return returnValue;
        }

        public static void AddStruct(Databloc obj)
        {
            m_Struct.Add(obj);
            m_StructCount++;
        }

        public static void ClearEntreeSTS()
        {
            if (m_EntreeSTS != null)
            {
                m_EntreeSTS = null;
            }
        }

        public static DatablocArray GetEntreeSTS()
        {
            return m_EntreeSTS;
        }

        public static void AddEntreeSTS(DatablocArray db)
        {
            m_EntreeSTS = db;
        }

        public static void ClearFse()
        {
            if (m_Fse != null)
            {
                m_Fse = null;
            }
        }

        /// <summary>
        /// The Fse, Lot and Databloc slots each hold a single object: Add replaces the previous one
        /// instead of appending to it.
        /// </summary>
        public static CFse GetFse()
        {
            return m_Fse;
        }

        public static void AddFse(CFse fse)
        {
            m_Fse = fse;
        }

        public static void ClearLot()
        {
            if (m_Lot != null)
            {
                m_Lot = null;
            }
        }

        public static CLot GetLot()
        {
            return m_Lot;
        }

        public static void AddLot(CLot lot)
        {
            m_Lot = lot;
        }

        public static void ClearDatabloc()
        {
            if (m_Databloc != null)
            {
                m_Databloc = null;
            }
        }

        public static Databloc GetDatabloc()
        {
            return m_Databloc;
        }

        public static void AddDatabloc(Databloc Databloc)
        {
            m_Databloc = Databloc;
        }

        public static void ClearEntreeTLA()
        {
            if (m_EntreeTLA != null)
            {
                m_EntreeTLA = null;
            }
        }

        public static DatablocArray GetEntreeTLA()
        {
            return m_EntreeTLA;
        }

        /// <summary>
        /// Like the SRT and STS zones, the TLA zone is replaced as a whole, not merged.
        /// </summary>
        public static void AddEntreeTLA(DatablocArray Databloc)
        {
            m_EntreeTLA = Databloc;
        }
    }
}
