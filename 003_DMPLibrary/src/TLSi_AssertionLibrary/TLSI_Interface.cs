using Microsoft.VisualBasic;

namespace TLSi_AssertionLibrary
{
    /// <summary>
    /// What the libraries ask of the host program: show a message, read the CPS card, ask for the
    /// card's PIN. The teleservices implement it (Interface_TLSI) and set
    /// structures_publiques_generales.TLSI_librairie.
    /// </summary>
    public interface TLSI_Interface
    {
        void AfficherPopUp(string message, PopupErreurType type = PopupErreurType.Erreur, string titre = "");
        int AfficherPopUpWithStyle(string message, PopupErreurType type = PopupErreurType.Erreur, MsgBoxStyle style = MsgBoxStyle.OkOnly, string titre = "");
        void chargerInformationsMedecinDeIni();
        string demanderSaisieCodePorteur();
        bool LireCPS_DossierPatient();
    }
}
