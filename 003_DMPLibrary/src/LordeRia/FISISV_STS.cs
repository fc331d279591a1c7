/*
 * Wraps the STS library in the same way as the SRT wrappers: FISISV_STS_InitLIB loads it into
 * Fisisv.hDll_STS, and every other method looks up exports by name from that handle. Input is
 * built in Fisisv's STS zone by CommencerZoneEntree and then CompleterZoneEntree. Assistance or
 * Tarification then go through PRIVE_STS_AppelerFonctionSTS, which flattens the zone to bytes,
 * calls the export, stores any output zone through Tools.PRIVE_StockerStruct and releases it.
 * FISISV_STS_TermLIB ends the session and frees the loaded library, so the handle cannot be used
 * after it.
 */
using Microsoft.VisualBasic;
using System;
using System.Linq;
using TraitementSydetiaCA;

namespace LordeRia
{
    public static class FISISV_STS
    {

        //Déclaration des Fonction WINAPI
        [System.Runtime.InteropServices.UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
        private delegate ushort STS_InitLIB2(string sesamini);
        private delegate ushort STS_TermLIB();
        private delegate ushort STS_LireVersion(ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        private delegate ushort STS_Tarification(Char pMotifAppel, Byte[] pZDataIn, uint tailleDataIn, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        /// <summary>
        /// Assistance differs from Tarification only by the extra scope argument; both take a
        /// one-character call reason and return an output zone.
        /// </summary>
        private delegate ushort STS_Assistance(Char pMotifAppel, ushort lPorteeAppel, Byte[] pZDataIn, uint tailleDataIn, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        private delegate ushort STS_LibererZoneMem(IntPtr Zone);

        //Déclaration des Fonctions

        //Constantes
        const int STS_FONCTION_ASSISTANCE = 1;
        const int STS_FONCTION_TARIFICATION = 2;

        public static int FISISV_STS_InitLIB()
        {
            // This must run before any other method here, since they all look up exports through
            // Fisisv.hDll_STS.
            Fisisv.hDll_STS = DeclareCS32.LoadLibrary(Fisisv.repdll + Fisisv.CPT_LIBSTS);

            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_STS, "STS_InitLIB2");
            var managedDelegate = (STS_InitLIB2)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(STS_InitLIB2));

            return managedDelegate(Fisisv.sesamini);
        }

        public static long FISISV_STS_TermLIB()
        {
            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_STS, "STS_TermLIB");
            var managedDelegate = (STS_TermLIB)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(STS_TermLIB));

            ushort err = managedDelegate();
            // The library is unloaded after its termination export returns; the method returns the
            // export's status, not the result of FreeLibrary.
            DeclareCS32.FreeLibrary(Fisisv.hDll_STS);
            return err;
        }

        public static long FISISV_STS_LireVersion()
        {
            IntPtr pLectFonction = DeclareCS32.GetProcAddress(Fisisv.hDll_STS, "STS_LireVersion");
            ushort errcode = 0;
            IntPtr ZDonneesSortie = System.IntPtr.Zero;
            uint TailleDonneesSortie = 0;

            var managedDelegate = (STS_LireVersion)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(pLectFonction, typeof(STS_LireVersion));
            managedDelegate(ref ZDonneesSortie, ref TailleDonneesSortie);
            Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);

            return errcode;
        }

        public static long FISISV_STS_Assistance(string pMotifAppel, long lPorteeAppel)
        {
            // Only the first character of pMotifAppel is sent, so "AB" sends 'A' and an empty
            // string throws IndexOutOfRangeException. lPorteeAppel is narrowed to ushort, so 65537
            // becomes 1.
            return PRIVE_STS_AppelerFonctionSTS(STS_FONCTION_ASSISTANCE, pMotifAppel[0], (ushort)lPorteeAppel);
        }

        public static long FISISV_STS_Tarification(string pMotifAppel)
        {
            // Tarification has no scope, so 0 is passed, and the Tarification branch does not
            // forward it.
            return PRIVE_STS_AppelerFonctionSTS(STS_FONCTION_TARIFICATION, pMotifAppel[0], 0);
        }

        private static long PRIVE_STS_AppelerFonctionSTS(int iFonction, Char pMotifAppel, ushort lPorteeAppel)
        {
            ushort errcode = 0;
            string pBloc = "";
            uint lBufLen;
            IntPtr ZDonneesSortie = IntPtr.Zero;
            uint TailleDonneesSortie = 0;

            // Contrôle de séquence d'appels
            DatablocArray Db = Fisisv.GetEntreeSTS();
            // Returns BADSEQUENCE when FISISV_STS_CommencerZoneEntree has not created the zone.
            if (Db == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }
            pBloc = Db.GetBloc();
            lBufLen = Db.GetBlocLen();
            // An empty zone reaches the library as a null array with length 0.
            if (lBufLen == 0)
            {
                pBloc = null;
            }

            byte[] ZDonneesEntree = null;
            // Each char is narrowed to its low byte, as for the SRT input.
            if (pBloc != null) ZDonneesEntree = pBloc.ToCharArray().Select(b => (byte)b).ToArray();

            // An iFonction that matches neither constant calls nothing and returns 0.
            switch (iFonction)
            {
                case STS_FONCTION_ASSISTANCE:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de STS_Assistance", "AffichageBlocsSTSAssistance", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_STS, "STS_Assistance");
                    var managedDelegate = (STS_Assistance)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(STS_Assistance));
                    errcode = managedDelegate(pMotifAppel, lPorteeAppel, ZDonneesEntree, lBufLen, ref ZDonneesSortie, ref TailleDonneesSortie);
                    Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);
                    break;

                case STS_FONCTION_TARIFICATION:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de STS_Tarification", "AffichageBlocsSTSTarification", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer1 = DeclareCS32.GetProcAddress(Fisisv.hDll_STS, "STS_Tarification");
                    var managedDelegate1 = (STS_Tarification)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer1, typeof(STS_Tarification));
                    errcode = managedDelegate1(pMotifAppel,ZDonneesEntree, lBufLen, ref ZDonneesSortie, ref TailleDonneesSortie);
                    Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);
                    break;
            }

            // Both branches can set ZDonneesSortie; the zone is released only when it is non-null,
            // after it has been stored.
            if (ZDonneesSortie != System.IntPtr.Zero)
            {
                var nativeMethodPointer2 = DeclareCS32.GetProcAddress(Fisisv.hDll_STS, "STS_LibererZoneMem");
                var managedDelegate2 = (STS_LibererZoneMem)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer2, typeof(STS_LibererZoneMem));
                managedDelegate2(ZDonneesSortie); 
            }

            return errcode;
        }

        public static long FISISV_STS_AfficherZoneEntree()
        {

            string pBloc = "";
            uint lBufLen;
            DatablocArray db = Fisisv.GetEntreeSTS();
            if (db == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }
            pBloc = db.GetBloc();
            lBufLen = db.GetBlocLen();
            // An empty zone is displayed as null, matching the way it is sent to the library.
            if (lBufLen == 0)
            {
                pBloc = null;
            }
            // Affichage si nécessaire
            Tools.PRIVE_AfficherStruct("FISISV_STS_AfficherZoneEntree", "AffichageBlocsDebug", pBloc, lBufLen);

            // Returns 0 whenever the STS zone exists.
            return 0;
        }

        public static long FISISV_STS_CommencerZoneEntree()
        {
            long retour = (int)Fisisv.RET.OK;

            // Replaces any earlier STS zone with an empty one, discarding the blocs added before.
            Fisisv.ClearEntreeSTS();
            Fisisv.AddEntreeSTS(new DatablocArray());
            return retour;
        }

        public static long FISISV_STS_CompleterZoneEntree(string pGroupe, long lBufLen)
        {
            long retour = (int)Fisisv.RET.OK;

            // Contrôle de séquence d'appels 
            DatablocArray db = Fisisv.GetEntreeSTS();
            if (db == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }
            // Anomalies de paramétrage
            if (string.IsNullOrEmpty(pGroupe))
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT);
            }
            if (pGroupe.Length < 6 + Strings.Len(Fisisv.FISISV_SEPAR))
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT);
            }
            // A group that does not parse into a bloc returns BAD_STRUCTTYPE.
            Databloc oNewDatabloc = Tools.PRIVE_SSVBuffer2Databloc(pGroupe, lBufLen);
            if (oNewDatabloc == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE);
            }
            // Debug en option
            oNewDatabloc.DebugDisplay("Bloc ajouté à la zone d'entrée STS", false);

            // On sauvegarde le bloc, la structure de destination de l'appel
            db.AddGroup(oNewDatabloc);
            return retour;
        }
    }
}
