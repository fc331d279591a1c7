/*
 * Wraps the SRT native library for managed callers: FISISV_SRT_InitLIB loads the library and
 * stores its handle in Fisisv.hDll_SRT, and every other wrapper here looks up its export by name
 * from that handle with GetProcAddress and turns it into a delegate before calling it. Calls that
 * take input data follow a fixed sequence. CommencerZoneEntree puts a fresh DatablocArray in
 * Fisisv, CompleterZoneEntree appends parsed blocs to it, and the public operation wrappers then
 * go through PRIVE_SRT_AppelerFonctionSRT. That method flattens the array into a byte buffer,
 * invokes the chosen export and passes any output zone to Tools.PRIVE_StockerStruct. Zones that
 * the library allocates are handed back to SRT_LibererZoneMem once their content has been stored.
 */
using Microsoft.VisualBasic;
using System;
using System.Linq;
using System.Text;
using TraitementSydetiaCA;

namespace LordeRia
{
    public static class FISISV_SRT
    {

        // Déclaration des Fonction WINAPI
        [System.Runtime.InteropServices.UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
        private delegate ushort SRT_InitLIB2(string sesamPath);
        private delegate ushort SRT_TermLIB();
        /// <summary>
        /// Delegates that return data take a ref IntPtr and a ref uint: the library writes into
        /// them the address and byte length of a zone it allocated, and the caller must later hand
        /// that address back to SRT_LibererZoneMem.
        /// </summary>
        private delegate ushort SRT_LireVersion(ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        private delegate ushort SRT_SauvegarderReferentiel(string comment);
        private delegate ushort SRT_RechercherParMotCle(string MotCle, uint CadreRecherche, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        private delegate ushort SRT_RechercherParFiltre(string Filtre, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        /// <summary>
        /// Delegates that take input receive a byte array and its length;
        /// PRIVE_SRT_AppelerFonctionSRT builds that array from the flattened input zone and passes
        /// null with length 0 when the zone is empty.
        /// </summary>
        private delegate ushort SRT_ConsulterDonnee(string identifiant, string DatReference, Byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        private delegate ushort SRT_ModifierDonnee(string Identifiant, string DateEffet, Byte[] ZDonneesEntree, uint TailleDonneesEntree);
        private delegate ushort SRT_AnnulerModification(string Identifiant, Byte[] ZDonneesEntree, uint TailleDonneesEntree);
        /// <summary>
        /// ControlerDonnees reports its verdict through the single Resultat byte instead of an
        /// output zone; PRIVE_SRT_AppelerFonctionSRT maps 'N' or 'n' in that byte to CONTROLE_NOK.
        /// </summary>
        private delegate ushort SRT_ControlerDonnees(string Identifiant, string DateReference, Byte[] ZDonneesEntree, uint TailleDonneesEntree, ref byte Resultat);
        private delegate ushort SRT_AppliquerRegle(string Identifiant, Byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        private delegate ushort SRT_ControleComplet(Byte[] ZDonneesEntree, uint TailleDonneesEntree, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        /// <summary>
        /// Releases a zone returned by one of the data-returning exports; it has to run after the
        /// zone's content has been copied out, because the pointer cannot be read afterwards.
        /// </summary>
        private delegate void SRT_LibererZoneMem(IntPtr Zone);

        // Déclaration des Fonctions

        public static long FISISV_SRT_InitLIB(long convention)
        {
            // Every other method here depends on this handle, so this call must come first; repdll
            // ends with a backslash when it is not empty (Fisisv.InitInstance adds it), so the
            // library file name can be appended directly.
            Fisisv.hDll_SRT = DeclareCS32.LoadLibrary(Fisisv.repdll + Fisisv.CPT_LIBSRT);

            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_InitLIB2");
            var managedDelegate = (SRT_InitLIB2)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(SRT_InitLIB2));
            // The library receives the ini path read by Fisisv.InitInstance from the Sesamini
            // option, and its ushort status is widened to long.
            return managedDelegate(Fisisv.sesamini);
        }

        public static long FISISV_SRT_TermLIB()
        {
            // Looks up and calls the termination export through the handle stored by
            // FISISV_SRT_InitLIB, and returns its status.
            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_TermLIB");
            var managedDelegate = (SRT_TermLIB)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(SRT_TermLIB));
            return managedDelegate();
        }

        public static ushort FISISV_SRT_LireVersion()
        {
            IntPtr ZDonneesSortie = System.IntPtr.Zero;
            uint TailleDonneesSortie = 0;

            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_LireVersion");
            var managedDelegate = (SRT_LireVersion)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(SRT_LireVersion));
            ushort errcode = managedDelegate(ref ZDonneesSortie, ref TailleDonneesSortie);
            // The version zone is stored before SRT_LibererZoneMem releases it, because the data
            // can no longer be read once it has been released.
            Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);
            var nativeMethodPointer2 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_LibererZoneMem");
            var managedDelegate2 = (SRT_LibererZoneMem)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer2, typeof(SRT_LibererZoneMem));
            managedDelegate2(ZDonneesSortie);
            return errcode;
        }

        public static long FISISV_SRT_SauvegarderReferentiel(string comment)
        {
            // Passes the comment directly to the library and returns its status; no output zone is
            // involved.
            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_SauvegarderReferentiel");
            var managedDelegate = (SRT_SauvegarderReferentiel)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(SRT_SauvegarderReferentiel));
            return managedDelegate(comment);
        }

        /// <param name="mot_cle">Mot clé utilisé pour la recherche</param>
        /// <param name="cadre_rech">Définit les données recherchées si = 1 codes de regroupement, si = 2 regroupements, si = 0 les deux</param>
        public static ushort FISISV_SRT_RechercherParMotCle(string mot_cle, uint cadre_rech)
        {
            IntPtr ZDonneesSortie = System.IntPtr.Zero;
            uint TailleDonneesSortie = 0;
            ushort errode;

            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_RechercherParMotCle");
            var managedDelegate = System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer<SRT_RechercherParMotCle>(nativeMethodPointer);
            errode = managedDelegate(mot_cle, cadre_rech, ref ZDonneesSortie, ref TailleDonneesSortie);

            // The zone is stored whatever errode holds; the status is passed to
            // Tools.PRIVE_StockerStruct together with the zone.
            Tools.PRIVE_StockerStruct(errode, ZDonneesSortie, TailleDonneesSortie, true);

            // The search result is stored before the native zone is freed.
            if (ZDonneesSortie != System.IntPtr.Zero)
            {
                // The release call runs only when the library returned a zone, so a search that
                // allocated nothing skips it.
                var nativeMethodPointer1 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_LibererZoneMem");
                var managedDelegate1 = System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer<SRT_LibererZoneMem>(nativeMethodPointer1);
                managedDelegate1(ZDonneesSortie);
            }

            return errode;
        }

        /// <param name="pFiltre">Numero à tester</param>
        public static ushort FISISV_SRT_RechercherParFiltre(string pFiltre)
        {
            IntPtr ZDonneesSortie = System.IntPtr.Zero;
            uint TailleDonneesSortie = 0;

            var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_RechercherParFiltre");
            var managedDelegate = (SRT_RechercherParFiltre)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(SRT_RechercherParFiltre));
            // Follows the same store-then-release pattern as the keyword search, with the filter
            // string as the only criterion.
            ushort errcode = managedDelegate(pFiltre, ref ZDonneesSortie, ref TailleDonneesSortie);
            
            Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);

            if (ZDonneesSortie != System.IntPtr.Zero)
            {
                var nativeMethodPointer2 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_LibererZoneMem");
                var managedDelegate2 = (SRT_LibererZoneMem)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer2, typeof(SRT_LibererZoneMem));
                managedDelegate2(ZDonneesSortie);
            }

            return errcode;
        }

        public static long FISISV_SRT_CommencerZoneEntree()
        {
            long retour = (int)Fisisv.RET.OK;

            // Starts a new SRT input sequence: the previous input array is dropped and replaced by
            // an empty one, so any blocs added before this call are lost.
            Fisisv.ClearEntreeSRT();
            Fisisv.AddEntreeSRT(new DatablocArray());
         
            return retour;
        }

        public static long FISISV_SRT_AfficherZoneEntree()
        {
            string pBloc = "";
            uint lBufLen;
            DatablocArray db = Fisisv.GetEntreeSRT();
            if (db == null)
            {
                // When CommencerZoneEntree has not run, the zone is null and the call sequence is
                // reported as BADSEQUENCE through Tools.TrapFISISVError.
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }
            pBloc = db.GetBloc();
            lBufLen = Convert.ToUInt32(db.GetBlocLen());
            // An empty zone is displayed as null rather than as an empty string, the same way
            // PRIVE_SRT_AppelerFonctionSRT treats it before a native call.
            if (lBufLen == 0)
            {
                pBloc = null;
            }
            // Affichage si nécessaire
            Tools.PRIVE_AfficherStruct("FISISV_SRT_AfficherZoneEntree", "AffichageBlocsDebug", pBloc, lBufLen);
            // Returns 0 whenever the input zone exists, whatever the display step did.
            return 0;
        }

        public static long FISISV_SRT_CompleterZoneEntree(string pGroupe, long lBufLen)
        {
            long retour = (int)Fisisv.RET.OK;

            // Contrôle de séquence d'appels 
            DatablocArray db = Fisisv.GetEntreeSRT();
            if (db == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }
            // Anomalies de paramétrage
            if (pGroupe == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT);
            }
            // The minimum length is 6 plus the separator length; with the four-character
            // FISISV_SEPAR that makes 10, so a 9-character group returns BAD_STRUCT.
            if (Strings.Len(pGroupe) < 6 + Fisisv.FISISV_SEPAR.Length)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT);
            }
            // Creater d'un bloc avec le flux Ssv
            Databloc oNewDatabloc = Tools.PRIVE_SSVBuffer2Databloc(pGroupe, lBufLen);
            if (oNewDatabloc == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE);
            }
            // Debug en option
            oNewDatabloc.DebugDisplay("Bloc ajouté à la zone d'entrée SRT", false);

            // On sauvegarde le bloc, la structure de destination de l'appel
            db.AddGroup(oNewDatabloc);
            return retour;
        }

        public static long PRIVE_SRT_AppelerFonctionSRT(int iFonction, string pIdentifiant, string pDate)
        {
            ushort errcode = 0;
            long retour;
            string pBloc = "";
            uint lBufLen;
            System.IntPtr ZDonneesSortie = System.IntPtr.Zero;
            uint TailleDonneesSortie = 0;
            byte pResultat = 0;
            StringBuilder pStringBuilder = new StringBuilder(Fisisv.LONG_RESSOURCE);

            // Contrôle de séquence d'appels
            DatablocArray db = Fisisv.GetEntreeSRT();
            if (db == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }
            // The whole input array is flattened into one string, and its length from GetBlocLen
            // is what the native call receives as TailleDonneesEntree.
            pBloc = db.GetBloc();
            lBufLen = db.GetBlocLen();
            // An empty zone becomes null, so the library receives a null array with length 0
            // instead of an empty buffer.
            if (lBufLen == 0)
            {
                pBloc = null;
            }

            byte[] ZDonneesEntree = null;
            // Each char is narrowed to its low byte: 'é' (U+00E9) becomes 0xE9, while '€' (U+20AC)
            // becomes 0xAC.
            if (pBloc != null) ZDonneesEntree = pBloc.ToCharArray().Select(b => (byte)b).ToArray();

            // Opérer
            switch (iFonction)
            {
                case (int)Fonctions.ConsulterDonnee:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de SRT_ConsulterDonnee", "AffichageBlocsSRTConsulterDonnee", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_ConsulterDonnee");
                    var managedDelegate = (SRT_ConsulterDonnee)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(SRT_ConsulterDonnee));
                    errcode = managedDelegate(pIdentifiant, pDate, ZDonneesEntree, lBufLen, ref ZDonneesSortie, ref TailleDonneesSortie);

                    // Consultation returns an output zone; it is stored here and then released by
                    // the shared step after the switch.
                    Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);
                    break;

                case (int)Fonctions.ModifierDonnee:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de SRT_ModifierDonnee", "AffichageBlocsSRTModifierDonnee", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer1 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_ModifierDonnee");
                    var managedDelegate1 = (SRT_ModifierDonnee)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer1, typeof(SRT_ModifierDonnee));
                    errcode = managedDelegate1(pIdentifiant,pDate, ZDonneesEntree, lBufLen);
                    // Modification returns no zone, so only its status goes through
                    // FISISV_SSV.TrapSSVError, which can show a popup for a non-zero code.
                    FISISV_SSV.TrapSSVError(errcode);
                    break;

                case (int)Fonctions.AnnulerModification:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de SRT_AnnulerModification", "AffichageBlocsSRTAnnulerModification", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer2 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_AnnulerModification");
                    var managedDelegate2 = (SRT_AnnulerModification)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer2, typeof(SRT_AnnulerModification));
                    // Cancellation takes no date, so pDate is not passed on in this branch.
                    errcode = managedDelegate2(pIdentifiant, ZDonneesEntree, lBufLen);
                    FISISV_SSV.TrapSSVError(errcode);
                    break;

                case (int)Fonctions.ControlerDonnees:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de SRT_ControlerDonnees", "AffichageBlocsSRTControlerDonnees", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer3 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_ControlerDonnees");
                    var managedDelegate3 = (SRT_ControlerDonnees)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer3, typeof(SRT_ControlerDonnees));
                    // The verdict is written to pResultat and is interpreted only after the
                    // switch, once any output zone has been handled.
                    errcode = managedDelegate3(pIdentifiant, pDate, ZDonneesEntree, lBufLen, ref pResultat);
                    FISISV_SSV.TrapSSVError(errcode);
                    break;

                case (int)Fonctions.AppliquerRegle:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de SRT_AppliquerRegle", "AffichageBlocsSRTAppliquerRegle", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer4 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_AppliquerRegle");
                    var managedDelegate4 = (SRT_AppliquerRegle)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer4, typeof(SRT_AppliquerRegle));
                    errcode = managedDelegate4(pIdentifiant, ZDonneesEntree, lBufLen, ref ZDonneesSortie, ref TailleDonneesSortie);
                    Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);
                    break;

                case (int)Fonctions.ControleComplet:
                    // Affichage si nécessaire
                    Tools.PRIVE_AfficherStruct("Bloc en entrée de SRT_ControleComplet", "AffichageBlocsSRTControleComplet", pBloc, lBufLen);
                    // Opération
                    var nativeMethodPointer5 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_ControleComplet");
                    var managedDelegate5 = (SRT_ControleComplet)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer5, typeof(SRT_ControleComplet));
                    // The full check uses neither the identifier nor the date; it works on the
                    // input zone alone.
                    errcode = managedDelegate5(ZDonneesEntree, lBufLen, ref ZDonneesSortie, ref TailleDonneesSortie);
                    Tools.PRIVE_StockerStruct(errcode, ZDonneesSortie, TailleDonneesSortie, true);
                    break;
            }

            // This is the single release point for all branches: only the consultation, rule and
            // full-check branches can set ZDonneesSortie, and in the other branches it stays
            // IntPtr.Zero.
            if (ZDonneesSortie != System.IntPtr.Zero)
            {
                var nativeMethodPointer6 = DeclareCS32.GetProcAddress(Fisisv.hDll_SRT, "SRT_LibererZoneMem");
                var managedDelegate6 = (SRT_LibererZoneMem)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer6, typeof(SRT_LibererZoneMem));
                managedDelegate6(ZDonneesSortie);
            }

            // A successful control whose result byte is 'N' or 'n' returns CONTROLE_NOK (-99); any
            // other byte, or any non-zero status, returns errcode unchanged. For example, status 0
            // with 'n' gives -99, status 0 with 'O' gives 0, and status 5 gives 5 whatever the
            // byte.
            if (errcode == (int)Fisisv.RET.OK && iFonction == (int)Fonctions.ControlerDonnees)
            {
                if (pResultat == 'N' || pResultat == 'n')
                {
                    retour = (long)Fisisv.RET.CONTROLE_NOK;
                } else
                {
                    retour = errcode;
                }
            }
            else
            {
                retour = errcode;
            }

             return retour;
        }

        public static long FISISV_SRT_ConsulterDonnee(string pIdentifiant, string pDateReference)
        {
            // These thin entry points only pick the operation; the input zone must already have
            // been built with CommencerZoneEntree and CompleterZoneEntree.
            return PRIVE_SRT_AppelerFonctionSRT((int)Fonctions.ConsulterDonnee, pIdentifiant, pDateReference);
        }

        public static long FISISV_SRT_ModifierDonnee(string pIdentifiant, string pDateEffet)
        {
            return PRIVE_SRT_AppelerFonctionSRT((int)Fonctions.ModifierDonnee, pIdentifiant, pDateEffet);
        }

        public static long FISISV_SRT_AnnulerModification(string pIdentifiant)
        {
            // The date is null because the cancellation export takes none.
            return PRIVE_SRT_AppelerFonctionSRT((int)Fonctions.AnnulerModification, pIdentifiant, null);
        }

        public static long FISISV_SRT_ControlerDonnees(string pIdentifiant, string pDateReference)
        {
            return PRIVE_SRT_AppelerFonctionSRT((int)Fonctions.ControlerDonnees, pIdentifiant, pDateReference);
        }

        public static long FISISV_SRT_AppliquerRegle( string pIdentifiant)
        {
            return PRIVE_SRT_AppelerFonctionSRT((int)Fonctions.AppliquerRegle, pIdentifiant, null);
        }
        public static long FISISV_SRT_ControleComplet()
        {
            // Both the identifier and the date are null because the full check uses only the input
            // zone.
            return PRIVE_SRT_AppelerFonctionSRT((int)Fonctions.ControleComplet, null, null);
        }
    }
}
