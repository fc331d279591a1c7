/*
 * Signs assertion text with a private key kept on a PKCS#11 (cryptoki) card session and supplies
 * the matching certificate and algorithm URI to the base SignatureProvider.
 * InitializeSignatureProvider must run first: it finds the slot and opens the read-write session
 * that every other member uses. sign checks the session state and prompts for the PIN and logs in
 * when needed. It then reloads the signature certificate, compares its subject with the one stored
 * in oldSubject, and returns a Base64 SHA256-RSA-PKCS signature. KeyInfoContent embeds whichever
 * certificate sign, Certificat or SetCertificate cached last.
 */
using cryptoki;
using static structures_publiques_generales;
using System;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using LordeRia.cps;

namespace TLSi_AssertionLibrary
{
    public class PsSignatureProvider : SignatureProvider
    {
        /// <summary>
        /// Null until InitializeSignatureProvider and again after disposeSession; only EtatSession
        /// checks it for null.
        /// </summary>
        private Session session;

        private X509Certificate2 certificatSignature;

        private AssertionFactory parent;

        /// <summary>
        /// Subject of the last certificate accepted; while it is empty, sign skips the subject
        /// comparison.
        /// </summary>
        private string oldSubject = "";

        private bool isLevel1Assertion;

        private Slot_t slot;

        public PsSignatureProvider(bool isLevel1Assertion)
        {
            this.isLevel1Assertion = isLevel1Assertion;
        }

        /// <summary>
        /// A failing slot lookup is only logged, and the null slot then raises AssertionException.
        /// An existing session is kept unless its state is Ko. Returns true on every path that does
        /// not throw.
        /// </summary>
        public bool InitializeSignatureProvider(AssertionFactory parent, string cps_ressource)
        {
            this.parent = parent;
            try
            {
                Slot_t cpsSlotAssertion = CpsUtil.getCpsSlot(cps_ressource);
                slot = cpsSlotAssertion;
            }
            catch (Exception ex)
            {
                CommonServices.Log("Erreur getCpsSlot : " + ex.Message);
            }
            if (slot == null)
            {
                throw new AssertionException("Carte CPS Absente ou Slot CPS invalide  : " + cps_ressource);
            }
            if (session == null)
            {
                session = slot.OpenSession(Session.SessionFlag.ReadWrite);
                if ((slot.GetTokenInfo().Flags & Slot_t.TokenFlag.UserPinInitialized) == Slot_t.TokenFlag.UserPinInitialized)
                {
                }
            }
            else if (session.Etat == SessionStatus.Ko)
            {
                session = slot.OpenSession(Session.SessionFlag.ReadWrite);
            }
            return true;
        }

        /// <summary>
        /// Nulling the field makes EtatSession report Ko and lets the next
        /// InitializeSignatureProvider open a new session.
        /// </summary>
        public void disposeSession()
        {
            if (session != null)
            {
                session.Dispose();
                session = null;
            }
        }

        public X509Certificate2 Certificat
        {
            get
            {
                // Loaded once and cached; a null lookup leaves the field null, so the next read
                // tries again.
                if (certificatSignature == null)
                {
                    certificatSignature = CpsUtil.getCertificate(session, "Certificat de Signature CPS");
                    if (certificatSignature == null)
                    {
                        return null;
                    }
                    // The subject becomes the reference only once the session is usable, so a read
                    // made before login sets no baseline.
                    if (session.Etat != SessionStatus.Ko && session.Etat != SessionStatus.PinInactif)
                    {
                        oldSubject = certificatSignature.SubjectName.Name;
                    }
                }
                return certificatSignature;
            }
        }

        /// <summary>
        /// The given certificate is used by KeyInfoContent until sign reloads the certificate from
        /// the card.
        /// </summary>
        public void SetCertificate(X509Certificate2 certificate)
        {
            certificatSignature = certificate;
        }

        public X509Certificate2 GetCertificate(string label)
        {
            return CpsUtil.getCertificate(session, label);
        }

        public SessionStatus EtatSession
        {
            get
            {
                if (session == null)
                {
                    return SessionStatus.Ko;
                }
                return session.Etat;
            }
        }

        public void loginToSession(string codePin)
        {
            // Does nothing unless the PIN is still inactive.
            if (session.Etat == SessionStatus.PinInactif)
            {
                session.Login(Session.UserType.User, codePin);
            }
        }

        protected override string sign(string dataToSign)
        {
            bool modePinLocal = false;
            string codePorteur = "";
            SessionStatus etatCarte = session.Etat;
            // Each failure path clears the cached certificate so KeyInfoContent cannot reuse it
            // after a rejected signature.
            if (etatCarte == SessionStatus.Ko)
            {
                certificatSignature = null;
                throw new AssertionException("Session CPS invalide");
            }
            if (etatCarte == SessionStatus.PinInactif)
            {
                codePorteur = TLSI_librairie.demanderSaisieCodePorteur();
                if (string.IsNullOrEmpty(codePorteur))
                {
                    certificatSignature = null;
                    throw new AssertionException("Session CPS invalide");
                }
                try
                {
                    // Set before Login, so the flag marks a PIN entered during this call.
                    modePinLocal = true;
                    session.Login(Session.UserType.User, codePorteur);
                }
                catch (Exception)
                {
                    certificatSignature = null;
                    throw new AssertionException("Session CPS invalide");
                }
            }
            CommonServices.Log("getCertificate");
            certificatSignature = CpsUtil.getCertificate(session, "Certificat de Signature CPS");
            // Example: a first sign records subject A. If a later call reads subject B, the
            // certificate is cleared, the session logged out and oldSubject emptied, so the next
            // call accepts B as the new reference.
            if (certificatSignature.SubjectName.Name != oldSubject && oldSubject.Length > 0)
            {
                certificatSignature = null;
                session.Logout();
                oldSubject = "";
                throw new AssertionException("Session CPS invalide");
            }
            oldSubject = certificatSignature.SubjectName.Name;
            CommonServices.Log("getCryptoObjectFromAttribute");
            // The private key is found by its label, and its handle is wrapped for the signing
            // mechanism.
            CryptokiObject obj = CpsUtil.getCryptoObjectFromAttribute(session, CryptokiClass.PrivateKey, "CPS_PRIV_SIG");
            CommonServices.Log("obj.GetAttribute");
            CommonServices.Log("handle = " + obj.Handle);
            CryptokiKey pk = new CryptokiKey(obj.Handle);
            Mechanism mk = new Mechanism(MechanismType.SHA256_RSA_PKCS);
            CryptokiSign cs = new CryptokiSign(session, mk, pk);
            // The text is signed as UTF-8 bytes, and the raw signature is returned in Base64.
            byte[] data = Encoding.UTF8.GetBytes(dataToSign);
            string signature = Convert.ToBase64String(cs.Sign(data, 0, data.Length));
            // The card is re-read with the PIN only when that PIN was typed in this call and the
            // assertion is not level 1.
            if (modePinLocal && !isLevel1Assertion)
            {
                parent.relectureCartePs(codePorteur);
            }
            return signature;
        }

        protected override string KeyInfoContent
        {
            get
            {
                // Wraps the DER bytes of the cached certificate in Base64 inside X509Data. It
                // expects certificatSignature to be set already.
                StringBuilder keyInfo = new StringBuilder("<X509Data><X509Certificate>");
                keyInfo.Append(Convert.ToBase64String(certificatSignature.RawData));
                keyInfo.Append("</X509Certificate></X509Data>");
                return keyInfo.ToString();
            }
        }

        /// <summary>
        /// This URI names RSA with SHA-256, the same pairing as the SHA256_RSA_PKCS mechanism used
        /// in sign.
        /// </summary>
        internal override string SignatureAlgorithm => "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256";

        /// <summary>
        /// Returns the raw attribute value that CpsUtil finds for the given class and label in the
        /// current session.
        /// </summary>
        public byte[] getValueFromAttributeSession(CryptokiClass classe, string label)
        {
            return CpsUtil.getValueFromAttribute(session, classe, label);
        }
    }
}
