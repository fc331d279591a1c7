/*
 * Sends an authorization change for the MEDECIN_TRAITANT role to the DMP habilitation SOAP service
 * and reports whether it worked. launchExample first refreshes the VIHF through the base class
 * when dateVIHF is more than an hour old. It then builds the service from the shared
 * authentication certificate and calls setAuthorization with vihfElement. It logs the status and
 * context to the console and returns true only on success.
 */
using DMPLibrary.HabilitationService;
using DMPLibrary.SoapService;
using DMPLibrary.Tools;
using static structures_publiques_generales;
using System;
using System.Windows.Forms;

namespace DMPLibrary.ServicesDMP
{
    public class SetAuthorization : BaseService
    {
        public bool launchExample(Boolean useCPS, actionType action, Boolean medecin_traitant, Boolean justeMedecinTraitant)
        {
            try
            {
                // On recharge le VIHF si necessaire
                if (dateVIHF.AddHours(1) < DateTime.UtcNow)
                {
                    rafraichirVIHF(patientIns);
                }
                Console.WriteLine("\nDebut de l'exemple d'ajout d'autorisation");
                // Creation du service
                SoapService.HabilitationSoapService habilitationService2 = new HabilitationSoapService(AuthentificationUtil.AuthentificationUtil_instance.authCertificate);
                Console.WriteLine("Service Habilitation cree");
                // Appel du service exemple
                HabilitationService.setAuthorizationResponse rep;
                // When removing and justeMedecinTraitant is false, the flag sent is forced to
                // false whatever medecin_traitant holds. Every other case passes medecin_traitant
                // through unchanged. The role is MEDECIN_TRAITANT in both calls.
                if (action == actionType.SUPPRESSION && justeMedecinTraitant == false)
                {
                    rep = habilitationService2.setAuthorization(action, roleType.MEDECIN_TRAITANT, false, vihfElement);
                }
                else {
                    rep = habilitationService2.setAuthorization(action, roleType.MEDECIN_TRAITANT, medecin_traitant, vihfElement);
                }
                Console.WriteLine("status=" + rep.status);
                Console.WriteLine("context=" + rep.context);
                // Only the exact status "DMPOk" counts as success. Any other status opens a
                // message box with the context as text and the status as caption, then returns
                // false.
                if (rep.status == "DMPOk")
                {
                    return true;
                }
                else
                {
                    MessageBox.Show(rep.context, rep.status, MessageBoxButtons.OK);
                    return false;
                }
            }
            catch (Exception e)
            {
                // Any exception, including one from the VIHF refresh, becomes a DMPSystemError.
                // Its label joins the outer message with up to two levels of inner messages. For
                // messages A, B and C this gives "A : B\nC". The label is shown in an error popup
                // and false is returned.
                tErreursDMP erreurDMP_ = default(tErreursDMP);
                erreurDMP_.CodeErreur = "DMPSystemError";
                erreurDMP_.LibelleErreur = e.Message;
                if (e.InnerException != null)
                {
                    erreurDMP_.LibelleErreur += " : " + e.InnerException.Message;
                    if (e.InnerException.InnerException != null)
                    {
                        erreurDMP_.LibelleErreur += "\n" + e.InnerException.InnerException.Message;
                    }
                }
                MELDEREN_librairie.AfficherPopUp(erreurDMP_.LibelleErreur, PopupErreurType.Erreur, "");
                return false;
            }

        }
    }
}
