/*
 * Helper layer over the cryptoki wrapper for card slots. It lists slot descriptions, finds a slot
 * by name, looks up token objects by class and optional label, and builds an X509Certificate2 from
 * a certificate object. getCertificate chains getValueFromAttribute and
 * getCryptoObjectFromAttribute. getCardType reads a card-type code from a certificate extension
 * and maps it to a short label through translateCardType, falling back to "CPX" on any failure.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using cryptoki;

namespace LordeRia.cps
{
    public class CpsUtil
    {
        const byte bTrue = 1;
        const byte bFalse = 0;

        /// <summary>
        /// Retourne la liste des noms des slots : épssss (cps) supportées
        /// </summary>
        /// <returns></returns>
        public static List<string> getCpsList()
        {
            // Returns an empty list, not null, when no slot is reported. Otherwise it holds one
            // description per slot in slot order, each read after that slot's token info is
            // requested.
            List<string> nbCps = new List<string>();
            List<Slot_t> epss = Cryptoki.Instance.GetSlotList(true);
            if (epss.Count == 0)
                return nbCps;

            for (int i = 0; i < epss.Count; i++)
            {
                Cryptoki.Instance.GetTokenInfo(epss[i].getId());
                var slotinfo = epss[i].getInformation();
                nbCps.Add(slotinfo.Description);
            }
            return nbCps;
        }

        /// <summary>
        /// Matches a slot whose description equals the trimmed name, or that name prefixed with
        /// "PSS Reader on ". " X " therefore matches "X" and "PSS Reader on X". Returns the first
        /// match, or null when the name is null or nothing matches.
        /// </summary>
        public static Slot_t getCpsSlot(string slot_name)
        {
            //Retourne le slot associé à l'identifiant en parametre
            //select slot
            List<Slot_t> epss = Cryptoki.Instance.GetSlotList(true);
            if (epss.Count == 0)
                return null;

            for (int i = 0; i < epss.Count; i++)
            {
                Cryptoki.Instance.GetTokenInfo(epss[i].getId());
                var slotinfo = epss[i].getInformation();
                if (slot_name != null)
                {
                    if (slotinfo.Description == slot_name.Trim() || slotinfo.Description=="PSS Reader on "+ slot_name.Trim())
                    {
                        return epss[i];
                    }
                }
            }
            return null;
        }


        /// <summary>
        /// initialise la gestion de la CPS (initializeCPS)
        /// </summary>
        public static void initializeCPS()
        {
            // Clears the elementary and organisation certificates cached in CommonServices before
            // the slot list is queried.
            CommonServices.certificatACElementaire = null;
            CommonServices.certificatACElementaireOrganisation = null;
            // récup des slots disponibles  
            List<Slot_t> lstSlots = Cryptoki.Instance.GetSlotList(true); 
        }
        /// <summary>
        /// reinitialise la gestion de la CPS (reinitializeCPS)
        /// </summary>
        public static void reinitializeCPS()
        {
            // Disposes the shared Cryptoki instance that every other method here goes through.
            Cryptoki.Instance.Dispose();
        }
         /// <summary>
         /// An empty label searches by object class alone; a non-empty label adds a UTF-8 label
         /// attribute, so both must match. The class is encoded as the four bytes of its uint value
         /// in machine byte order. The label must not be null, since its Length is read.
         /// </summary>
         public static CryptokiObject getCryptoObjectFromAttribute(Session s, CryptokiClass classe, String label)
        {
            CryptokiAttribute[] pattern;

            if (label.Length == 0)
            {
                pattern = new CryptokiAttribute[] { new CryptokiAttribute(CryptokiAttribute.CryptokiType.Class, BitConverter.GetBytes((uint)classe)) };
            }
            else
            {
                pattern = new CryptokiAttribute[] { new CryptokiAttribute(CryptokiAttribute.CryptokiType.Class, BitConverter.GetBytes((uint)classe)),
                                    new CryptokiAttribute(CryptokiAttribute.CryptokiType.Label, Encoding.UTF8.GetBytes(label)) } ;
            }

            //Liste les objets contenant comme attribut le pattern
            CryptokiObjectEnumerator o = new CryptokiObjectEnumerator(s, pattern);
            
    
            // At most two matches are fetched and only the first is returned. The enumerator is
            // closed before the result is inspected, and null means no object matched.
            CryptokiObject[] objects = o.GetObjects(2);
            o.Close();         

            if (objects.Length == 0)
            {                
                return null;
            }
            else 
            {                
                return objects[0];
            }
        }

        //Retourne la valeur de la donnée elementaire présente
        public static Byte[] getValueFromAttribute(Session s, CryptokiClass classe, String label)
        {
            // A null from the lookup is passed through; otherwise the raw bytes of the Value
            // attribute are returned.
            CryptokiObject co = getCryptoObjectFromAttribute(s, classe, label);
            if (co == null) 
            {                
                return null;
            }
            else
            {
                return co.GetAttribute(CryptokiAttribute.CryptokiType.Value).Value;
            }
        }

        public static X509Certificate2 getCertificate(Session s, String label)
        {
            // A null session or no matching certificate object both give null; otherwise the Value
            // bytes are parsed as a DER certificate.
            if (s == null)
                return null;
            Byte[] derCert = getValueFromAttribute(s, CryptokiClass.Certificate, label);
            if (derCert == null)
                return null;
            else
                return new X509Certificate2(derCert);
        }

        public static string getCardType(X509Certificate2 certificate)
        {
            string cardType=null;
            try
            {
                
                // If the extension is absent, GetExtensionByOidValue returns null and the RawData
                // access throws, which the catch turns into "CPX" like every other failure.
                byte[] bytesIdentifCarte = CpsUtil.GetExtensionByOidValue(certificate, "1.2.250.1.71.1.2.2").RawData;
                if (bytesIdentifCarte == null || bytesIdentifCarte.Length == 0)
                {
                    throw new Exception("Ext GipCardType non trouvé");
                }
                else
                {
                    // The extension must be exactly three bytes long. The code is its last byte,
                    // so raw data ending in 2 yields "CDE-CPE".
                    if(bytesIdentifCarte.Length!=3)
                    {
                        throw new Exception("Ext GipCardType invalide");
                    }
                    short codeCard = bytesIdentifCarte[2];
                    cardType = CpsUtil.translateCardType(codeCard);

                    //traduction de la donnee recu par la cps
                    if (cardType==null)
                        throw new Exception("GipCardType inconnu "+codeCard);
                }
            }
            catch (Exception ex)
            {
                cardType = "CPX";
            }
            return cardType;
        }

        public static X509Extension GetExtensionByOidValue(X509Certificate2 certificat, string oidValue)
        {
            X509Extension _extension = null;

            // Scans every extension without stopping early, so if the OID occurs more than once
            // the last occurrence is returned; null when none matches.
            System.Security.Cryptography.X509Certificates.X509ExtensionEnumerator enu = certificat.Extensions.GetEnumerator();
            while (enu.MoveNext())
            {
                System.Security.Cryptography.X509Certificates.X509Extension current = enu.Current;
                if (current.Oid.Value == oidValue)
                    _extension = current;
            }

            return _extension;
        }

        public static String translateCardType(short codeCard)
        {
            String cardType = null;

            // Codes 0 to 3 map to labels; any other code returns null, which getCardType treats as
            // a failure.
            switch (codeCard)
            {
                case 0:
                    cardType = "CPS";
                    break;
                case 1:
                    cardType = "CPF";
                    break;
                case 2:
                    cardType = "CDE-CPE";
                    break;
                case 3:
                    cardType = "CPA";
                    break;
            }
            return cardType;
        }

    }
}
