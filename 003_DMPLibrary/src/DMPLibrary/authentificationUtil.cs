/*
 * Finds the practitioner's authentication and signature certificates, either in the current user's
 * certificate store (CPS card) or in two PKCS#12 files, then reads the practitioner's identity
 * from the signature certificate into public fields. loadCertificates is the entry point: it picks
 * the source, calls chargerInformationsMedecinDeCertificat, and turns any exception into a logged
 * false result. All state lives in instance fields, and AuthentificationUtil_instance is a static
 * instance through which callers can share it.
 */
using System;
using System.Linq;

namespace DMPLibrary
{
    public class AuthentificationUtil
    {
        /// <summary>
        /// Full subject of the last certificate parsed by chargerInformationsMedecinDeCertificat.
        /// </summary>
        public string certificateSubject = "";


        public string type_Id_National = "";
        public string id_National = "";
        /// <summary>
        /// profession and savoirFaireRPPS keep these defaults unless the parsed certificate has the
        /// matching extension; secteurActiviteRPPS is not changed by this class.
        /// </summary>
        public string profession = "10";
        public string savoirFaireRPPS = "SM26";
        public string identifiant_facturation = "";
        public string vrai_code_specialite = "";
        public string secteurActiviteRPPS = "SA07";
        public string nomStructure = "";
        public string identifiant_structure = "";

        public string industryClassCode = "";
        public string typeActivite = "";
        public string nom_Patronymique_medecin = "";
        public string prenom_Usuel_medecin = "";

        /// <summary>
        /// Recomputed from the first character of the certificate's CN on every parse.
        /// </summary>
        public bool estMedecin = true;


        /// <summary>
        /// Both flags are reset first, so they describe only certif; a certificate with no enhanced
        /// key usage extension leaves both false.
        /// </summary>
        private void typeCertificat(System.Security.Cryptography.X509Certificates.X509Certificate2 certif, ref bool hasClientAuthentication, ref bool hasSmartCardLogon)
        {
            string clientAuthenticationOid = "1.3.6.1.5.5.7.3.2";
            string smartCardLogonOid = "1.3.6.1.4.1.311.20.2.2";
            hasClientAuthentication = false;
            hasSmartCardLogon = false;
            foreach (System.Security.Cryptography.X509Certificates.X509Extension extension in certif.Extensions)
            {
                System.Security.Cryptography.X509Certificates.X509EnhancedKeyUsageExtension ext = extension as System.Security.Cryptography.X509Certificates.X509EnhancedKeyUsageExtension;
                if (ext != null)
                {
                    foreach (System.Security.Cryptography.Oid oid in ext.EnhancedKeyUsages)
                    {
                        if ((oid.Value == clientAuthenticationOid))
                        {
                            hasClientAuthentication = true;
                        }
                        if ((oid.Value == smartCardLogonOid))
                        {
                            hasSmartCardLogon = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fields persist between calls, so certificates found once are reused by later
        /// loadPkcs11Certificates calls on the same instance.
        /// </summary>
        public static AuthentificationUtil AuthentificationUtil_instance = new AuthentificationUtil();

        public System.Security.Cryptography.X509Certificates.X509Certificate2 authCertificate;
        public System.Security.Cryptography.X509Certificates.X509Certificate2 signatureCertificate;
        public System.Security.Cryptography.X509Certificates.X509Certificate2 authCertificateLogiciel;

        /// <summary>
        /// With useCPS the store search runs; otherwise both certificates are reloaded from fixed
        /// files on every call. Either way the practitioner data is then read from the signature
        /// certificate. Any exception is logged and yields false; expiry messages, which contain
        /// "CPS est expirée", are also shown in a popup.
        /// </summary>
        public bool loadCertificates(bool useCPS, bool privilegierCPS)
		{
            try
            {
                if (useCPS)
                {
                    loadPkcs11Certificates();
                }
                else
                {
                    // The software certificates' password is the workstation's own, [DMP] motdepassecertificats of the program's ini.
                    string motDePasse = structures_publiques_generales.parametre("DMP", "motdepassecertificats", "");
                    authCertificate = new System.Security.Cryptography.X509Certificates.X509Certificate2(@"C:/certificats/authentification.p12", motDePasse);
                    signatureCertificate = new System.Security.Cryptography.X509Certificates.X509Certificate2(@"C:/certificats/signature.p12", motDePasse);
                }
                chargerInformationsMedecinDeCertificat(signatureCertificate, privilegierCPS);
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("CPS est expirée"))
                {
                    structures_publiques_generales.MELDEREN_librairie.AfficherPopUp(ex.Message, PopupErreurType.Erreur, "");
                }
                CommonServices.Log(ex.Message);
               return false;
            }
            return true;
        }

        public void chargerInformationsMedecinDeCertificat(System.Security.Cryptography.X509Certificates.X509Certificate2 certificate, bool privilegierCPS)
        {
            certificateSubject = certificate.Subject;
            // Splitting on '+' as well as ',' separates the parts of multi-valued name attributes,
            // so each attribute is matched on its own.
            var elements = certificate.Subject.Split(new char[] { ',', '+' });

            for (short i = 0; i < certificate.Extensions.Count; i++)
            {
                var ext = certificate.Extensions[i];

                if (ext.Oid.Value == "1.2.250.1.71.1.2.7")
                {
                    //Profession codée ASIP-Santé : 1.2.250.1.71.1.2.7
                    profession = "";
                    // The byte at index 2 of the raw extension value is written in decimal, so a
                    // byte of 21 gives "21".
                    int profByte = ext.RawData[2];
                    profession += profByte.ToString();

                }
                else if (ext.Oid.Value == "1.2.250.1.71.4.2.5")
                {
                    savoirFaireRPPS = "";
                    // Byte 3 is a length and the characters follow from index 4: with a length of
                    // 4, bytes 4 to 7 are appended one char each. A length running past the end of
                    // the data throws, which loadCertificates turns into false.
                    short tailleNomSF = ext.RawData[3];
                    short index = 0;
                    for (index = 0; index < tailleNomSF; index++)
                    {
                        var charByte = (char)ext.RawData[index + 4];
                        savoirFaireRPPS += charByte;
                    }

                }

            }

            string nomPrenom = "";
            string nom = "";
            string prenom = "";
            string cn = "";
            string t = "";
            // When an attribute appears more than once, the last occurrence wins.
            foreach(string element in elements)
            {
                if (element.Trim().StartsWith("OID.2.5.4.65="))
                {
                    t = element.Trim().Split('=')[1];
                }
               
                if (element.Trim().StartsWith("CN="))
                {
                    cn = element.Trim().Split('=')[1];
                }
                if (element.Trim().StartsWith("SN="))
                {
                    nom = element.Trim().Split('=')[1];
                }
                if (element.Trim().StartsWith("G="))
                {
                    prenom = element.Trim().Split('=')[1];
                }
                if (element.Trim().StartsWith("OU="))
                {
                    nomPrenom = element.Trim().Split('=')[1];

                }
                if (element.Trim().StartsWith("T="))
                {
                    string strprofession = element.Trim().Split('=')[1];
                }
               
            }

            int identifiantStructure = 0;
            // Only a numeric OU within int range becomes the structure identifier: "12345" is
            // kept, while a name or a number above 2147483647 leaves identifiant_structure
            // unchanged.
            if ( nomPrenom.Length > 0 && int.TryParse(nomPrenom, out identifiantStructure))
            {
                identifiant_structure = nomPrenom;
            }


            // Names already known are kept unless one of them is empty or privilegierCPS asks for
            // them to be taken from the certificate.
            if ((nom_Patronymique_medecin.Length == 0|| prenom_Usuel_medecin.Length ==0) | privilegierCPS)
            {
                // With SN and G both missing, the OID.2.5.4.65 value is used only if it has
                // exactly two space-separated words: "NOM PRENOM" gives nom "NOM" and prenom
                // "PRENOM", while any other word count leaves the names unchanged.
                if (nom.Length == 0 && prenom.Length == 0 && t.Length > 0)
                {
                    string[] split = t.Split(' ');
                    if (split.Length == 2)
                    {
                        nom_Patronymique_medecin = split[0];
                        prenom_Usuel_medecin = split[1];
                    }
                }
                else
                {
                    // Reached when SN or G is present, so the missing one is stored as an empty
                    // string.
                    nom_Patronymique_medecin = nom;
                    prenom_Usuel_medecin = prenom;
                }
            }

            CommonServices.Log("certif : nom_Patronymique_medecin : " + nom_Patronymique_medecin);
            CommonServices.Log("certif : prenom_Usuel_medecin : " + prenom_Usuel_medecin);

            // The first CN character is the type of national identifier and the rest is the
            // identifier: CN "81234" gives type "8", id "1234" and estMedecin true. An empty CN
            // throws here.
            type_Id_National = cn.Substring(0, 1);
            estMedecin = false;
            // Types 0, 8, 2 and 9 set estMedecin; any other type leaves it false.
            if (type_Id_National == "0" || type_Id_National == "8")
            {
                estMedecin = true;
            }
            if (type_Id_National == "2" || type_Id_National == "9" )
            {
                estMedecin = true;
            }
            id_National = cn.Substring(1, cn.Length - 1);
        }



        /// <summary>
        /// Searches only for certificates not already loaded, but checks both for expiry at the
        /// end, even those loaded by an earlier call. Throws when either cannot be found or has
        /// expired.
        /// </summary>
        public void loadPkcs11Certificates()
        {
            CommonServices.Log("loadPkcs11Certificates");
            bool hasClientAuthentication = false;
            bool hasSmartCardLogon = false;
            String cpsIssuer = null;
            if (authCertificate == null || signatureCertificate == null)
            {
               
                System.Security.Cryptography.X509Certificates.X509Store store = new System.Security.Cryptography.X509Certificates.X509Store(
                    System.Security.Cryptography.X509Certificates.StoreName.My,
                    System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser);
                store.Open(System.Security.Cryptography.X509Certificates.OpenFlags.ReadWrite);
                //find certificate to be used
                if (authCertificate == null)
                {
                    // There is no break, so among unexpired certificates with both client
                    // authentication and smart card logon usages the last one enumerated wins, and
                    // its issuer is remembered.
                    foreach (System.Security.Cryptography.X509Certificates.X509Certificate2 certif in store.Certificates)

                    {
                        if (certif.NotAfter > DateTime.Now)
                        {
                            typeCertificat(certif, ref hasClientAuthentication, ref hasSmartCardLogon);

                            if (hasSmartCardLogon && hasClientAuthentication)
                            {
                                authCertificate = certif;
                                cpsIssuer = certif.Issuer;
                            }


                        }
                    }
                }

                // The second pass accepts client authentication alone, again keeping the last
                // match.
                if (authCertificate == null)
                {
                    foreach (System.Security.Cryptography.X509Certificates.X509Certificate2 certif in store.Certificates)

                    {
                        if (certif.NotAfter > DateTime.Now)
                        {
                            typeCertificat(certif, ref hasClientAuthentication, ref hasSmartCardLogon);

                            if (hasClientAuthentication)
                            {
                                authCertificate = certif;
                                cpsIssuer = certif.Issuer;
                            }
                        }
                    }
                }


                


                if (signatureCertificate == null)
                {
                    foreach (System.Security.Cryptography.X509Certificates.X509Certificate2 certif in store.Certificates)

                    {
                        // The signature certificate must share the authentication certificate's
                        // issuer and allow non-repudiation; cpsIssuer is set only when this call
                        // found the authentication certificate, otherwise it is null and nothing
                        // matches.
                        if (certif.Issuer.Equals(cpsIssuer) && certif.NotAfter > DateTime.Now)
                        {
                            foreach (System.Security.Cryptography.X509Certificates.X509Extension extension in certif.Extensions)
                            {
                                if (extension is System.Security.Cryptography.X509Certificates.X509KeyUsageExtension)
                                {
                                    if ((((System.Security.Cryptography.X509Certificates.X509KeyUsageExtension)extension).KeyUsages    &   System.Security.Cryptography.X509Certificates.X509KeyUsageFlags.NonRepudiation) 
                                        == System.Security.Cryptography.X509Certificates.X509KeyUsageFlags.NonRepudiation)
                                    {
                                        signatureCertificate = certif;
                                    }
                                }
                            }



                        }
                    }
                }


                if (authCertificate == null)
                {
                    CommonServices.Log("Certificat d'Authentification CPS");
                    // Fallback lookup by label through CommonServices.factory for whichever
                    // certificate the store did not yield.
                    authCertificate = CommonServices.factory.getCertificate("Certificat d'Authentification CPS");
                    cpsIssuer = authCertificate.Issuer;
                }

                if (signatureCertificate == null)
                {
                    CommonServices.Log("Certificat de Signature CPS");
                    signatureCertificate = CommonServices.factory.getCertificate("Certificat de Signature CPS");
                }


                if (authCertificate == null || signatureCertificate == null)
                {
                    CommonServices.Log("authCertificate||sign null");
                    string erreur = "Impossible de charger les certificats de la carte CPS, Votre Carte CPS est-elle bien insérée dans le lecteur ?";
                    if (authCertificate == null)
                    {
                        // The flags describe the last certificate examined by typeCertificat, not
                        // the whole store.
                        erreur = erreur + ",authCertificate null, hasSmartCardLogon = " + (hasSmartCardLogon ? 1 : 0) + ", hasClientAuthentication = " + (hasClientAuthentication ? 1 : 0);
                    }

                    if (signatureCertificate == null)
                    {
                        erreur += ",signatureCertificate null";
                    }
                    CommonServices.Log("authCertificate||sign null : " + erreur);
                    throw new Exception(erreur);
                }
            }


            CommonServices.Log("authCertificate : " + authCertificate.Subject);
            CommonServices.Log("signatureCertificate : " + signatureCertificate.Subject);
            // These messages contain "CPS est expirée", which loadCertificates checks for to show
            // them in a popup; the date is written day/month/year.
            if (authCertificate.NotAfter < DateTime.Now)
            {
                throw new Exception("Votre carte CPS est expirée depuis le " + authCertificate.NotAfter.ToString("dd/MM/yyyy"));
            }

            if (signatureCertificate.NotAfter < DateTime.Now)
            {
                throw new Exception("Votre carte CPS est expirée depuis le " + signatureCertificate.NotAfter.ToString("dd/MM/yyyy"));
            }
        }
      
    }
}
