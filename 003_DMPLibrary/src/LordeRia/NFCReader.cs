using System;
using System.Text;
using System.Threading;
using LordeRia;
using TLSi_AssertionLibrary;

namespace LordeRia
{
    /// <summary>
    /// Watches the PC/SC card readers: counts the cards put in a reader (compteurCarte) and calls
    /// lireVitale when one is, and tells whether the Vitale card is still in its reader.
    /// lireVitaleAPCV receives the token of the Vitale card application.
    /// </summary>
    public class NFCReader
    {
        public enum Statut_Lecteur
        {
            STATUT_NON_PRET,
            STATUT_PRET
        }

        public delegate void CallBack_LireVitale();
        public delegate void CallBack_LireVitaleAPCV(string tokenVitale);

        public CallBack_LireVitale lireVitale;
        public CallBack_LireVitaleAPCV lireVitaleAPCV;

        /// <summary>Number of cards put in a reader since the start.</summary>
        public static int compteurCarte;
        /// <summary>The card connected by updateVitaleStatus.</summary>
        public static IntPtr pcsc_card = IntPtr.Zero;

        private const uint SCARD_SCOPE_USER = 0;
        private const int SCARD_PRESENT = 0x4;
        private readonly AssertionFactory parent;
        private Thread surveillance;
        private bool carteVue;

        public NFCReader(AssertionFactory parent)
        {
            this.parent = parent;
        }

        /// <summary>Starts watching the readers in the background.</summary>
        public void Watch()
        {
            if (surveillance != null)
                return;
            surveillance = new Thread(Surveiller) { IsBackground = true };
            surveillance.Start();
        }

        private void Surveiller()
        {
            while (true)
            {
                bool carte = false;
                try
                {
                    carte = CartePresente();
                }
                catch (Exception)
                {
                }
                if (carte && !carteVue)
                {
                    compteurCarte++;
                    CallBack_LireVitale cb = lireVitale;
                    if (cb != null)
                        cb();
                }
                carteVue = carte;
                Thread.Sleep(1000);
            }
        }

        /// <summary>True when a card is in one of the readers.</summary>
        private static bool CartePresente()
        {
            IntPtr contexte;
            if (WinSCardOld.SCardEstablishContext(SCARD_SCOPE_USER, IntPtr.Zero, IntPtr.Zero, out contexte) != 0)
                return false;
            try
            {
                uint taille = 0;
                if (WinSCardOld.SCardListReaders(contexte, null, null, ref taille) != 0 || taille == 0)
                    return false;
                byte[] noms = new byte[taille];
                if (WinSCardOld.SCardListReaders(contexte, null, noms, ref taille) != 0)
                    return false;
                foreach (string lecteur in Encoding.ASCII.GetString(noms, 0, (int)taille).Split(new[] { '\0' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    IntPtr carte = IntPtr.Zero;
                    if (Connecter(contexte, lecteur, ref carte))
                    {
                        WinSCardOld.SCardDisconnect(carte, 0);
                        return true;
                    }
                }
                return false;
            }
            finally
            {
                WinSCardOld.SCardReleaseContext(contexte);
            }
        }

        private static bool Connecter(IntPtr contexte, string lecteur, ref IntPtr carte)
        {
            IntPtr protocole = IntPtr.Zero;
            return WinSCardOld.SCardConnect(contexte, lecteur, WinSCardOld.SDCard_ShareMode.SCARD_SHARE_SHARED,
                WinSCardOld.SDCard_Protocol.SCARD_PROTOCOL_T0 | WinSCardOld.SDCard_Protocol.SCARD_PROTOCOL_T1, ref carte, ref protocole) == 0;
        }

        /// <summary>Connects to the card in the reader resVitale; ready when there is one.</summary>
        public static Statut_Lecteur updateVitaleStatus(string resVitale, ref IntPtr card)
        {
            IntPtr contexte;
            if (WinSCardOld.SCardEstablishContext(SCARD_SCOPE_USER, IntPtr.Zero, IntPtr.Zero, out contexte) != 0)
                return Statut_Lecteur.STATUT_NON_PRET;
            if (card != IntPtr.Zero)
                WinSCardOld.SCardDisconnect(card, 0);
            card = IntPtr.Zero;
            return Connecter(contexte, resVitale, ref card) ? Statut_Lecteur.STATUT_PRET : Statut_Lecteur.STATUT_NON_PRET;
        }

        /// <summary>Ready while the card connected by updateVitaleStatus is still in its reader.</summary>
        public static Statut_Lecteur get_vitale_status(ref IntPtr card)
        {
            if (card == IntPtr.Zero)
                return Statut_Lecteur.STATUT_NON_PRET;
            byte[] nom = new byte[256];
            int longueurNom = nom.Length;
            int etat = 0;
            uint protocole = 0;
            byte[] atr = new byte[36];
            int longueurAtr = atr.Length;
            int rc = WinSCardOld.SCardStatus(card, nom, ref longueurNom, ref etat, ref protocole, atr, ref longueurAtr);
            return rc == 0 && etat >= SCARD_PRESENT ? Statut_Lecteur.STATUT_PRET : Statut_Lecteur.STATUT_NON_PRET;
        }
    }
}
