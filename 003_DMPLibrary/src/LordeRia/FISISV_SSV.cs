/*
 * Provides the status helper used by the SRT wrappers and the card-reading routine for the SSV
 * library. TrapSSVError returns each status unchanged and shows a popup for a non-zero code only
 * when the AffichageMessages option is set in the fisisv32 ini file. PRIVE_LireCarte chooses the
 * reader names and holder code to pass according to the card type, calls SSV_LireCartePS through
 * Fisisv.hDll_SSV, and splits the returned zone into Databloc entries in Fisisv's shared output
 * list.
 */
using System;
using TraitementSydetiaCA;

namespace LordeRia
{
    public static class FISISV_SSV
    {

        //Déclaration des Fonctio WINAPI
        private delegate ushort SSV_LibererZoneMem(IntPtr ZDonneesSortie);
        [System.Runtime.InteropServices.UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
        private delegate ushort SSV_LireCartePS(string NomRessource_CPS, string NomRessource_VIT, string pCodePorteur_CPS, ref IntPtr ZDonneesSortie, ref uint TailleDonneesSortie);

        public static ushort TrapSSVError(ushort err)
        {
            string sErr;
            // OK returns at once without reading the ini file.
            if (err == (int)Fisisv.RET.OK)
            {
                return err;
            }

            // GetPrivateProfileInt falls back to 0, so the popup stays off unless the option is
            // present and non-zero.
            if (System.Convert.ToBoolean(DeclareCS32.GetPrivateProfileInt(Fisisv.OPTIONS_SECTION, "AffichageMessages", 0, structures_publiques_generales.fisisv32ini)))
            {
                // The code is shown in hex and in decimal; for example, 255 is displayed as "0xFF
                // (255)".
                sErr = string.Format("0x{0:X} ({0})", err);
                structures_publiques_generales.TLSI_librairie.AfficherPopUp(sErr, PopupErreurType.Erreur, "");
            }
            return err;
        }

        /// <param name="iTypeCarte">Type carte lue</param>
        /// <param name="pLecteur_CPS">Nom du périphérique ou repertoire contenant la carte CPS</param>
        /// <param name="pLecteur_VIT">Nom du périphérique ou repertoire contenant la carte VITALE</param>
        /// <param name="pDateDuJour">Date présente (à blanc normalement)</param>
        public static int PRIVE_LireCarte(int iTypeCarte, string pLecteur_CPS, string pLecteur_VIT, string pDateDuJour, string pDatePrescription, string pCodePorteur)
        {
            ushort errcode = 0;
            int iRet = 0;
            IntPtr pBloc = IntPtr.Zero; // OUT
            uint iTailleBloc = 0; // OUT
            string pCodePorteur_CPS = null; // IN
            string pNomRessource_VIT = null;
            string pNomRessource_CPS = null;

            // A Vitale read needs only the Vitale reader name; a PS read needs both reader names
            // and the holder code. Any other type throws ArgumentException before any native call.
            switch (iTypeCarte)
            {
                case Fisisv.TYPE_CARTEVITALE:
                    pNomRessource_VIT = pLecteur_VIT;
                    break;
                case Fisisv.TYPE_CARTEPS:
                    pNomRessource_CPS = pLecteur_CPS;
                    pNomRessource_VIT = pLecteur_VIT;
                    pCodePorteur_CPS = pCodePorteur;
                    break;
                default:
                    throw new ArgumentException("Invalid card type");
            }

            if (TrapSSVError(errcode) == 0)
            {
                switch (iTypeCarte)
                {
                    case Fisisv.TYPE_CARTEVITALE:
                        // The Vitale path makes no native call and returns 99999 after writing a
                        // console message.
                        Console.WriteLine("La fonction SSV_LireVITALE n'existe plus dans cette version de FISISV32.DLL, utilisez la fonction FISISV_LireDroitsVitale.");
                        iRet = 99999;
                        break;
                    case Fisisv.TYPE_CARTEPS:
                        var nativeMethodPointer = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_LireCartePS");
                        var managedDelegate = (SSV_LireCartePS)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer, typeof(SSV_LireCartePS));
                        errcode = managedDelegate(pNomRessource_CPS, pNomRessource_VIT, pCodePorteur_CPS, ref pBloc, ref iTailleBloc);
                        break;
                    default:
                        throw new ArgumentException("Invalid card type");
                }

                if (TrapSSVError(errcode) == 0)
                {
                    Databloc NewDatabloc;
                    int iPos = 0;
                    Fisisv.ClearStruct();
                    // Blocs are read one after another: each Databloc is built at offset iPos and
                    // its own length moves the offset forward, so a 30-byte zone holding blocs of
                    // 12 and 18 bytes yields two entries. The output list is cleared first, so
                    // only this read's blocs remain.
                    while (iPos < iTailleBloc)
                    {
                        NewDatabloc = new Databloc(pBloc, iTailleBloc, iPos);
                        Fisisv.AddStruct(NewDatabloc);
                        NewDatabloc.DebugDisplay("Bloc en sortie", false);
                        iPos += (int)NewDatabloc.GetBlocLen();
                    }
                }
                else
                {
                    // When the read fails, its native status is returned unchanged.
                    iRet = errcode;
                }
            }
            else
            {
                iRet = errcode;
            }
            var nativeMethodPointer1 = DeclareCS32.GetProcAddress(Fisisv.hDll_SSV, "SSV_LibererZoneMem");
            var managedDelegate1 = (SSV_LibererZoneMem)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(nativeMethodPointer1, typeof(SSV_LibererZoneMem));

            // The release status is assigned to errcode, but it does not affect the returned iRet.
            errcode = managedDelegate1(pBloc);

            return iRet;
        }
    }
}
