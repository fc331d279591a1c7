/*
 * Wraps the TLA entry points of the native SSV library whose handle is held in Fisisv.hDll_SSV.
 * Each public method looks up an export by name with GetProcAddress, binds it to a matching
 * private delegate and calls it. Returned blocks go through Tools.PRIVE_StockerStruct and are then
 * released with CDC120.LibererBlocs. The load, PdT and translate calls read their input from the
 * shared TLA input zone in Fisisv. That zone is reset by FISISV_TLA_CommencerZoneEntree and filled
 * by FISISV_TLA_CompleterZoneEntree; when it is missing, these calls return BADSEQUENCE. The
 * native ushort status is returned widened to long.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Windows.Interop;
using TraitementSydetiaCA;

namespace LordeRia
{
    /// <summary>
    /// Holds no state of its own; the DLL handle, the TLA input zone and the output structure all
    /// live in Fisisv.
    /// </summary>
    public static class TLA
    {
        #region CONSTANTES

        /// <summary>
        /// Selector values for PRIVE_TLA_ChargementDechargementPdT; each picks which native export
        /// its switch calls.
        /// </summary>
        public const int TLA_FONCTION_CHARGERFACTURESPDT = 3;
        public const int TLA_FONCTION_DECHARGERFACTURESPDT = 4;

        #endregion

        #region DELEGUE

        /// <summary>
        /// The attribute applies only to SSV_IdentifierTLA; the other delegates carry none and use
        /// the marshaler's default Winapi convention.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        private delegate ushort SSV_IdentifierTLA(string NomRessource_CPS, string pNumVersionCDC, ref System.IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        private delegate ushort SSV_SecuriserFacture(string NomRessource_CPS, string pCodePorteur_CPS, string pNoLogSituation, string pNumeroFacturation, byte[] ZDonneesEntree, uint TailleDonneesEntree,
            IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        /// <summary>
        /// ZDonneesSortie and TailleDonneesSortie are addresses of caller-allocated tables of block
        /// pointers and sizes; nbDonneesSortie goes in as the table capacity and is read back
        /// afterwards as the number of blocks to process.
        /// </summary>
        private delegate ushort SSV_DechargerTLA(string NomRessource_CPS, string NomRessource_VIT, string pCodePorteur_CPS, string pNumeroFacturation, ref short nbDonneesSortie, IntPtr ZDonneesSortie, IntPtr TailleDonneesSortie);
        private delegate ushort SSV_EffacerTLA(string NomRessource_CPS, string NomRessource_VIT, string pCodePorteur_CPS, string pNumeroFacturation, string pTypeDonnees);
        private delegate ushort SSV_TraduireFSE(byte[] ZDonneesEntree, uint TailleDonneesEntree, ref System.IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);
        /// <summary>
        /// Sizes here are ulong entries, eight bytes each, unlike the uint size tables of the PdT
        /// delegates.
        /// </summary>
        private delegate ushort SSV_ChargerDonneesTLA(string NomRessource_CPS, short pNbZDataIn, IntPtr ZDonneesEntree, ulong[] TailleDonneesEntree);
        private delegate ushort SSV_ChargerFacturesPdT(string NomRessource_CPS, string pNumeroFacturation, short pNbZDataIn, IntPtr ZDonneesEntree, uint[] TailleDonneesEntree,
            ref short nbDonneesSortie, IntPtr ZDonneesSortie, IntPtr TailleDonneesSortie);
        private delegate ushort SSV_DechargerFacturesPdT(string NomRessource_CPS, string NomRessource_VIT, string pCodePorteur_CPS, string pNumeroFacturation, short pNbZDataIn, IntPtr ZDonneesEntree, uint[] TailleDonneesEntree, ref System.Int16 nbDonneesSortie, IntPtr ZDonneesSortie, IntPtr TailleDonneesSortie);

        #endregion

        /// <summary>
        ///    Identification de l'identité de la Transaction Logique Applicative
        /// </summary>
        public static long FISISV_TLA_IdentifierTLA(string NomRessource_CPS, string pNumVersionCDC)
        {
            // Filled by the native call with the address of a block it allocates; the size comes
            // back in TailleDonneesSortie.
            nint ZDonneesSortie = IntPtr.Zero;
            uint TailleDonneesSortie = 0;

            // The export is resolved on every call; nothing is cached between calls.
            TLA.SSV_IdentifierTLA fonctionSSV = (TLA.SSV_IdentifierTLA)Marshal.GetDelegateForFunctionPointer(
                    DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_IdentifierTLA"),
                    typeof(TLA.SSV_IdentifierTLA));

            ushort retSSV = fonctionSSV(NomRessource_CPS, pNumVersionCDC, ref ZDonneesSortie, ref TailleDonneesSortie);

            // Stocker le bloc sortie  dans la zone de sortie (pour LPMSI_VITALE32 par la suite)
            Tools.PRIVE_StockerStruct(retSSV, ZDonneesSortie, TailleDonneesSortie, true);

            // The block is released after being handed to PRIVE_StockerStruct, whatever the return
            // code.
            CDC120.LibererBlocs(ZDonneesSortie);
            // The ushort status is widened to long for the public API.
            return retSSV;
        }

        /// <summary>
        ///     Déchargement de FSE-TLA. Le n° de facturation est un champ libre (5 à 70 caractères sauf '|').
        /// </summary>
        /// 
        public static long FISISV_TLA_DechargerFseTLA(string pResCPS, string pResLecteur, string pCodePorteur, string pNumFacturation)
        {
            // The three public unloading wrappers differ only by the export name; all of those
            // exports share the SSV_DechargerTLA signature.
            return PRIVE_TLA_Dechargement("SSV_DechargerFSETLA", pResCPS, pResLecteur, pCodePorteur, pNumFacturation);
        }
        public static long FISISV_TLA_DechargerFseTLA_NC(string pResCPS, string pResLecteur, string pCodePorteur, string pNumeroFacturation)
        {
            return PRIVE_TLA_Dechargement("SSV_DechargerFSETLANC", pResCPS, pResLecteur, pCodePorteur, pNumeroFacturation);
        }
        public static long FISISV_TLA_DechargerBeneficiaires(string pResCPS, string pResLecteur, string pCodePorteur, string pNumeroFacturation)
        {
            return PRIVE_TLA_Dechargement("SSV_DechargerBeneficiaires", pResCPS, pResLecteur, pCodePorteur, pNumeroFacturation);
        }
        /// <summary>
        /// Unloads up to 30 output blocks. Two unmanaged tables are passed: ptr1 receives block
        /// addresses and ptr2 their sizes. On success the output structure is cleared and refilled
        /// with every non-null block; on failure it is only cleared. The first nbDonneesSortie
        /// blocks are then released in both cases.
        /// </summary>
        public static long PRIVE_TLA_Dechargement(string fonction, string pResCPS, string pResLecteur, string pCodePorteur, string pNumeroFacturation)
        {
            ushort retSSV = 0;

            // Déclaration des variables adaptées à la fonction interfacée
            short nbDonneesSortie = 30;
            long[] ttDonneesSortie = new long[30];
            IntPtr[] ZDonneesSortie = new IntPtr[30];
            for (int i = 0; i < nbDonneesSortie; i++) { ttDonneesSortie[i] = 0; ZDonneesSortie[i] = IntPtr.Zero; }

            // Each table has 30 pointer-sized slots, matching the capacity sent in
            // nbDonneesSortie.
            IntPtr ptr1 = Marshal.AllocHGlobal(IntPtr.Size * ZDonneesSortie.Length);
            IntPtr ptr2 = Marshal.AllocHGlobal(IntPtr.Size * ZDonneesSortie.Length);

            TLA.SSV_DechargerTLA fonctionSSV = (TLA.SSV_DechargerTLA)Marshal.GetDelegateForFunctionPointer(
                    DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, fonction),
                    typeof(TLA.SSV_DechargerTLA));

            retSSV = fonctionSSV(pResCPS, pResLecteur, pCodePorteur, pNumeroFacturation, ref nbDonneesSortie, ptr1, ptr2);

            // Sizes are read as pointer-sized values, so each slot is 8 bytes in a 64-bit process
            // and 4 in a 32-bit one. All 30 slots are copied, not just the returned count.
            for (int i = 0; i < ttDonneesSortie.Length; i++) { ttDonneesSortie[i] = (long)Marshal.ReadIntPtr(ptr2, i * IntPtr.Size); }
            Marshal.Copy(ptr1, ZDonneesSortie, 0, ZDonneesSortie.Length);

            // The output structure is cleared on both branches, so a failed call leaves it freshly
            // cleared.
            if (retSSV.TrapSSVError() == 0)
            {
                Fisisv.ClearStruct();
                for (int i = 0; i < nbDonneesSortie; i++)
                {
                    // Null slots are skipped; for example, with a returned count of 2 and slot 1
                    // null, only slot 0 is stored.
                    if (ZDonneesSortie[i] != System.IntPtr.Zero)
                    {
                        // The pointer-sized size is narrowed to uint for storage.
                        Tools.PRIVE_StockerStruct(retSSV, ZDonneesSortie[i], (uint)ttDonneesSortie[i], false);
                    }
                }
            }
            else { Fisisv.ClearStruct(); }

            // Release is bounded by the count the native side returned, not by the 30-slot
            // capacity, and runs whether or not the call succeeded.
            for (int i = 0; i < nbDonneesSortie; i++)
            {
                CDC120.LibererBlocs(ZDonneesSortie[i]);
            }

            return retSSV;
        }

        /// <summary>
        ///     Suppression des données de la TLA
        /// </summary>
        /// 
        public static long FISISV_TLA_EffacerTLA(string pResCPS, string pResLecteur, string pCodePorteur, string pNumFacturation, string pTypeDonnees)
        {
            // Needs neither the input zone nor an output block; the native status is returned as
            // is.
            long retSSV;

            TLA.SSV_EffacerTLA fonctionSSV = (TLA.SSV_EffacerTLA)Marshal.GetDelegateForFunctionPointer(
                    DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_EffacerTLA"),
                    typeof(TLA.SSV_EffacerTLA));

            retSSV = fonctionSSV(pResCPS, pResLecteur, pCodePorteur, pNumFacturation, pTypeDonnees);

            return retSSV;
        }

        /// <summary>
        ///     Charger le contenu d'un bloc dans la TLA.
        /// </summary>
        /// 
        public static long FISISV_TLA_ChargerDonneesTLA(string pResLecteur)
        {
            // Sends exactly one input block: the current block of the TLA input zone.
            short nbDonneesDansFichierADN = 1;
            ulong[] ttDonneesDansFichierADN = new ulong[nbDonneesDansFichierADN];
            IntPtr[] ZDonneesEntree = new IntPtr[nbDonneesDansFichierADN];
            for (int i = 0; i < nbDonneesDansFichierADN; i++) { ttDonneesDansFichierADN[i] = 0; ZDonneesEntree[i] = System.IntPtr.Zero; }

            // Récupérer le bloc à envoyer dans la TLA en fonction de son numéro
            DatablocArray blocs = Fisisv.GetEntreeTLA();
            // A missing input zone is reported as BADSEQUENCE, so FISISV_TLA_CommencerZoneEntree
            // must have been called first.
            if (blocs == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }

            // Each char of the block string is then cast to a byte, keeping only its low 8 bits;
            // for example 'é' (U+00E9) becomes 0xE9.
            string entreeTLA = blocs.GetBloc();

            // Allocation de la mémoire pour l'entrée
            byte[] entreeByte = entreeTLA.ToCharArray().Select(b => (byte)b).ToArray();

            // The bytes are copied into unmanaged memory, because the native side receives a table
            // of pointers rather than a managed array.
            ZDonneesEntree[0] = Marshal.AllocHGlobal(entreeByte.Length);
            Marshal.Copy(entreeByte, 0, ZDonneesEntree[0], entreeByte.Length);
            // The size sent is GetBlocLen(), not the byte array length.
            ttDonneesDansFichierADN[0] = blocs.GetBlocLen();

            // Affichage du bloc transmis 
            Tools.PRIVE_AfficherStruct("Bloc en entrée de TLA_ChargerDonneesTLA", "AffichageBlocsTLA", entreeTLA, (uint)ttDonneesDansFichierADN[0]);

            // FONCTION TLA_ChargerDonneesTLA
            // Allocation de la mémoire pour le pointeur
            IntPtr ptr = Marshal.AllocHGlobal(IntPtr.Size * ZDonneesEntree.Length);

            // Sérialiser le pointeur en mémoire
            Marshal.Copy(ZDonneesEntree, 0, ptr, ZDonneesEntree.Length);

            // The pointer table written to ptr holds one slot, matching nbDonneesDansFichierADN =
            // 1.
            TLA.SSV_ChargerDonneesTLA fonctionSSV2 = (TLA.SSV_ChargerDonneesTLA)Marshal.GetDelegateForFunctionPointer(
                    DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_ChargerDonneesTLA"),
                    typeof(TLA.SSV_ChargerDonneesTLA));

            // The reader resource is passed in the delegate's NomRessource_CPS position.
            ushort retSSV = fonctionSSV2(pResLecteur, nbDonneesDansFichierADN, ptr, ttDonneesDansFichierADN);

            // The result of TrapSSVError is not used; the raw native status is returned.
            retSSV.TrapSSVError();

            return retSSV;
        }

        /// <summary>
        ///     Chargement des factures de professionel de santé depuis une CPS.
        /// </summary>
        /// 
        public static long FISISV_TLA_ChargerFacturesPdT(string pResLecteur, string pNumFacturation)
        {
            // Loading sends empty strings for the CPS resource and carrier code, because
            // SSV_ChargerFacturesPdT takes neither; the reader resource goes in its
            // NomRessource_CPS slot.
            return PRIVE_TLA_ChargementDechargementPdT(TLA_FONCTION_CHARGERFACTURESPDT, "", pResLecteur, "", pNumFacturation);
        }

        /// <summary>
        ///     Déchargement des factures de professionel de santé depuis une CPS.
        /// </summary>
        /// 
        public static long FISISV_TLA_DechargerFacturesPdT(string pResCPS, string pResLecteur, string pCodePorteur, string pNumFacturation)
        {
            return PRIVE_TLA_ChargementDechargementPdT(TLA_FONCTION_DECHARGERFACTURESPDT, pResCPS, pResLecteur, pCodePorteur, pNumFacturation);
        }


        /// <summary>
        /// Shared body of PdT loading and unloading. It builds a one-block input table (ptr1) from
        /// the TLA input zone and two 30-slot output tables: ptr3 for block addresses and ptr2 for
        /// sizes. It calls the export chosen by fonction, stores the returned blocks and releases
        /// them, as PRIVE_TLA_Dechargement does.
        /// </summary>
        public static long PRIVE_TLA_ChargementDechargementPdT(int fonction, string pResCPS, string pResLecteur, string pCodePorteur, string pNumFacturation)
        {
            ushort retSSV = 0;

            // Entree
            short nbDonneesDansFichierADN = 1;
            uint[] ttDonneesDansFichierADN = new uint[nbDonneesDansFichierADN];
            IntPtr[] ZDonneesEntree = new IntPtr[nbDonneesDansFichierADN];
            for (int i = 0; i < nbDonneesDansFichierADN; i++) { ttDonneesDansFichierADN[i] = 0; ZDonneesEntree[i] = System.IntPtr.Zero; }

            // Sortie
            short nbDonneesSortie = 30;
            long[] ttDonneesSortie = new long[30];
            IntPtr[] ZDonneesSortie = new System.IntPtr[30];
            for (int i = 0; i < nbDonneesSortie; i++) { ttDonneesSortie[i] = 0; ZDonneesSortie[i] = System.IntPtr.Zero; }

            // Récupérer le bloc à envoyer dans la TLA en fonction de son numéro
            DatablocArray blocs = Fisisv.GetEntreeTLA();
            if (blocs == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }
            string entreeTLA = blocs.GetBloc();

            // Allocation de la mémoire pour l'entrée
            byte[] entreeByte = entreeTLA.ToCharArray().Select(b => (byte)b).ToArray();

            ZDonneesEntree[0] = Marshal.AllocHGlobal(entreeByte.Length);
            Marshal.Copy(entreeByte, 0, ZDonneesEntree[0], entreeByte.Length);
            ttDonneesDansFichierADN[0] = blocs.GetBlocLen(); // Récupérer la taille du bloc
            // An empty block is sent as a null pointer with size 0 in the input table.
            if (ttDonneesDansFichierADN[0] == 0) { ZDonneesEntree[0] = System.IntPtr.Zero; }

            // Affichage du bloc transmis 
            Tools.PRIVE_AfficherStruct("Bloc en entrée de TLA_ChargementDechargementPdT", "AffichageBlocsTLA", entreeTLA, ttDonneesDansFichierADN[0]);

            // Allocation de la mémoire pour les pointeurs
            IntPtr ptr1 = Marshal.AllocHGlobal(IntPtr.Size * ZDonneesEntree.Length);
            // Sérialiser le pointeur en mémoire
            Marshal.Copy(ZDonneesEntree, 0, ptr1, ZDonneesEntree.Length);

            // Allocation de la mémoire pour les pointeurs
            IntPtr ptr2 = Marshal.AllocHGlobal(nbDonneesSortie * IntPtr.Size);

            // Allocation de la mémoire pour les pointeurs
            IntPtr ptr3 = Marshal.AllocHGlobal(nbDonneesSortie * IntPtr.Size);

            // Appel à la fonction d'interface en fonction
            switch (fonction)
            {
                case TLA_FONCTION_CHARGERFACTURESPDT:

                    TLA.SSV_ChargerFacturesPdT fonctionSSV = (TLA.SSV_ChargerFacturesPdT)Marshal.GetDelegateForFunctionPointer(
                            DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_ChargerFacturesPdT"),
                            typeof(TLA.SSV_ChargerFacturesPdT));

                    // Argument order matters: ptr3 is passed as the block-address table and ptr2
                    // as the size table, and the reads after the switch follow that order.
                    retSSV = fonctionSSV(pResLecteur, pNumFacturation, nbDonneesDansFichierADN, ptr1, ttDonneesDansFichierADN, ref nbDonneesSortie, ptr3, ptr2);
                    break;

                case TLA_FONCTION_DECHARGERFACTURESPDT:

                    TLA.SSV_DechargerFacturesPdT fonctionSSV2 = (TLA.SSV_DechargerFacturesPdT)Marshal.GetDelegateForFunctionPointer(
                            DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_DechargerFacturesPdT"),
                            typeof(TLA.SSV_DechargerFacturesPdT));

                    retSSV = fonctionSSV2(pResCPS, pResLecteur, pCodePorteur, pNumFacturation, nbDonneesDansFichierADN, ptr1, ttDonneesDansFichierADN, ref nbDonneesSortie, ptr3, ptr2);
                    break;

                // For any other selector no native function is called and retSSV stays 0.
                default:
                    break;
            }


            // As in PRIVE_TLA_Dechargement, all 30 pointer-sized slots are read; sizes from ptr2
            // and addresses from ptr3.
            for (int i = 0; i < ttDonneesSortie.Length; i++) { ttDonneesSortie[i] = (long)Marshal.ReadIntPtr(ptr2, i * IntPtr.Size); }
            Marshal.Copy(ptr3, ZDonneesSortie, 0, ZDonneesSortie.Length);

            if (retSSV.TrapSSVError() == 0)
            {
                Fisisv.ClearStruct();
                for (int i = 0; i < nbDonneesSortie; i++)
                {
                    if (ZDonneesSortie[i] != System.IntPtr.Zero)
                    {
                        Tools.PRIVE_StockerStruct(retSSV, ZDonneesSortie[i], (uint)ttDonneesSortie[i], false);

                    }
                }
            }
            else { Fisisv.ClearStruct(); }

            for (int i = 0; i < nbDonneesSortie; i++)
            {
                CDC120.LibererBlocs(ZDonneesSortie[i]);
            }

            // Frees the unmanaged copy of the input block once the native call has returned.
            Marshal.FreeHGlobal(ZDonneesEntree[0]);

            return retSSV;
        }


        /// <summary>
        ///     Traduction d'une trame FSE issue d'un fichier "PdT" dans la carte
        /// </summary>
        public static long FISISV_TLA_TraduireFSE()
        {
            // Translates the current input-zone block. The bytes are passed as a managed byte[];
            // the input length sits in TailleDonneesSortie. The native side returns one block
            // address in ZDonneesSortie and its size in TailleMaxDonneesSortie.
            uint TailleDonneesSortie;
            IntPtr ZDonneesSortie = IntPtr.Zero;
            uint TailleMaxDonneesSortie = 0;

            // On va chercher le bloc utilisé lors du dernier chargement dans la TLA
            DatablocArray blocs = Fisisv.GetEntreeTLA();
            if (blocs == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }

            // Same char-to-byte narrowing as in the load methods: only each char's low 8 bits are
            // kept.
            byte[] entreeTLA = blocs.GetBloc().ToCharArray().Select(b => (byte)b).ToArray();
            TailleDonneesSortie = blocs.GetBlocLen(); // Récupérer la taille du bloc

            TLA.SSV_TraduireFSE fonctionSSV = (TLA.SSV_TraduireFSE)Marshal.GetDelegateForFunctionPointer(
                    DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_TraduireFSE"),
                    typeof(TLA.SSV_TraduireFSE));

            ushort retSSV = fonctionSSV(entreeTLA, TailleDonneesSortie, ref ZDonneesSortie, ref TailleMaxDonneesSortie);

            // Stocker le bloc sortie (par la fonction TLA_TraduireFSE) dans la zone de sortie (pour LPMSI_VITALE32 par la suite)
            Tools.PRIVE_StockerStruct(retSSV, ZDonneesSortie, TailleMaxDonneesSortie, true);

            // The translated block is released after it has been handed to PRIVE_StockerStruct.
            CDC120.LibererBlocs(ZDonneesSortie);
            return retSSV;
        }

        /// <summary>
        ///     Initialiser la zone d'entrée de la TLA
        /// </summary>
        public static long FISISV_TLA_CommencerZoneEntree()
        {
            // Always returns 0. It empties the input zone and installs a fresh empty
            // DatablocArray, which the load, PdT and translate calls require.
            long retSSV = 0;

            Fisisv.ClearEntreeTLA();

            DatablocArray blocArray = new DatablocArray();
            Fisisv.AddEntreeTLA(blocArray);

            return retSSV;
        }

        /// <summary>
        ///     Remplir la zone d'entrée d'un bloc SSV-Buffer
        /// </summary>
        public static long FISISV_TLA_CompleterZoneEntree(string pGroupe, long lBufLen)
        {
            // Appends one validated block to the input zone; repeated calls append more blocks.
            long retSSV = 0;

            DatablocArray blocArray;
            blocArray = Fisisv.GetEntreeTLA();
            if (blocArray == null)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BADSEQUENCE);
            }

            // contrôle des paramètres d'entrée
            if (string.IsNullOrEmpty(pGroupe))
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT);
            }

            // The group string must be at least 10 characters long (6 plus the 4 of "<#F>"); for
            // example, a 9-character string returns BAD_STRUCT.
            if (pGroupe.Length < 6 + "<#F>".Length)
            {
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCT);
            }

            // The string is then converted with lBufLen by PRIVE_SSVBuffer2Databloc; a null result
            // or a type number of 0 means the conversion failed and is reported as BAD_STRUCTTYPE.
            Databloc aBloc;

            // création du bloc databloc
            aBloc = Tools.PRIVE_SSVBuffer2Databloc(pGroupe, lBufLen);
            // si le bloc n'a pas pu être créé, ou si son nTypeCourant est ZERO, il y a eu une erreur
            if (aBloc == null || aBloc.GetNumType() == 0)
            {
                aBloc = null;
                return Tools.TrapFISISVError((int)Fisisv.RET.BAD_STRUCTTYPE);
            }

            // The block is shown for tracing before it is added to the zone.
            aBloc.DebugDisplay("Bloc ajouté à la zone d'entrée TLA", false);

            // ajout dans la collection
            blocArray.AddGroup(aBloc);

            return retSSV;
        }

    }
}
