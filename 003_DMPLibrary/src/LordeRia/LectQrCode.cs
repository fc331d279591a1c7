/*
 * Turns text read from a serial 2D-code reader into prescriber, prescription, drug, card-token,
 * complementary-insurance or identity fields, then hands the result to the caller through the
 * callback delegates. WMI watchers and a scan of Win32_SerialPort pick out readers by device-id
 * substrings. AjouterLecteurQrCode first tries to join an existing named pipe as a client and only
 * opens the serial port itself when no server answers. The process that holds the port runs the
 * pipe server and either parses a scan locally or forwards it to the pipe client whose window is
 * in the foreground. messageSerieARenvoyer, serverPipes, lastProcessId and infosLecteurQrCode are
 * shared between the serial, WMI, timer and pipe threads; a non-null infosLecteurQrCode keeps the
 * pipe loops running. Callers set `type` and the callbacks before scans arrive, then call
 * InitialiserGestionQrCode and EcouterLecteurQrCode.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Pipes;
using System.IO.Ports;
using System.Linq;
using System.Management;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text;
using System.Threading;
using System.Timers;
using TraitementSydetiaCA;

namespace LordeRia
{
    public class LectQrCode
    {
        /// <summary>
        /// Set only by the generic all-numeric branch of LireTexteQrCode, where an 11-digit value
        /// gets an "8" prefix so it always holds 12 characters.
        /// </summary>
        public string rpps = "";
        /// <summary>
        /// Filled before majIdPresc is invoked on an ePrescription rejection, so that callback can
        /// read the reason; the successful paths do not write it.
        /// </summary>
        public string messageErreur = "";
        /// <summary>
        /// Set from the "ID" key of an ePrescription; when the key is absent it keeps whatever an
        /// earlier scan left.
        /// </summary>
        public string idPresc;
        /// <summary>
        /// The next three fields are filled by the Medicament branch: 14 characters after tag "01",
        /// 6 after "17" and up to 6 after "10".
        /// </summary>
        public string cip;
        public string datePeremption;
        public string numeroLot;
        /// <summary>
        /// Holds the whole scanned text for the APCV branch, which passes it to majIdPrescAPCV.
        /// </summary>
        public string tokenVitale = "";

        System.Threading.Thread thrQrCodeReader;
        /// <summary>
        /// Port used for generic reading; EcouterLecteurQrCode hands it by ref to
        /// HandleManagementObject, and a read failure sets it to null.
        /// </summary>
        public SerialPort port;
        /// <summary>
        /// Port bound by EcouterLecteurQrCode for any type other than generique, with
        /// DataReceivedQrCodeAMC as its handler.
        /// </summary>
        SerialPort portAMC;
        public static LectQrCode lectQrCode_Instance;

        /// <summary>
        /// Both the server side (GereMessageSerieSortieFin) and the client side
        /// (GereMessageSerieEntreeDebut) use this name, and PipeCree looks for the same name in the
        /// pipe listing.
        /// </summary>
        const string nomPipeQrCode = "QrCodePipe";
        /// <summary>
        /// Sent by the server on every timer tick so the client read loop wakes up;
        /// GereMessageSerieEntree skips it instead of parsing it.
        /// </summary>
        const string keepAliveMessage = "KeepAlive";
        /// <summary>
        /// Non-null only while this process is connected as a client of another process's pipe
        /// server.
        /// </summary>
        NamedPipeClientStream clientPipe = null;
        /// <summary>
        /// Created only on the server path of AjouterLecteurQrCode;
        /// DataReceivedCommun_Camera_Lect_QrCode restarts it, so the ping goes out only after two
        /// quiet minutes.
        /// </summary>
        System.Timers.Timer keepAlive;

        /// <summary>
        /// Filled by the AMC branch from the '#'-separated fields of the scanned text; it is a
        /// struct field, so the values are overwritten in place on each scan.
        /// </summary>
        public struct InfosAMCStruct
        {
            public string numeroAMC;
            public string numeroAdherent;
            public string typeConvention;
            public string CSR;
        }

        public InfosAMCStruct infosAMC;

        /// <summary>
        /// With generique, LireTexteQrCode picks a branch from the prefix of the scanned text; any
        /// other value forces the matching branch whatever the text looks like.
        /// </summary>
        public enum typeLecture
        {
            generique,
            ePrescription,
            Medicament,
            APCV,
            AMC,
            CarteIdentite,
            INS
        }

        /// <summary>
        /// Read by LireTexteQrCode to choose a parser, and by RelanceQrCode to choose which port to
        /// bind again.
        /// </summary>
        public typeLecture type;
        /// <summary>
        /// Records which kind of scan started the current thrGenerique, so that while that thread
        /// is alive, later AMC scans call the callback directly.
        /// </summary>
        public typeLecture typeLectureGeneric;

        /// <summary>
        /// Only majIdPrescAPCV receives data, the token; the other callbacks take no arguments and
        /// read the public fields after parsing.
        /// </summary>
        public Structures_publiques_services.StringCallbackMethode majIdPrescAPCV;
        public Structures_publiques_services.BasicCallbackMethode majIdPrescAMC;
        public Structures_publiques_services.BasicCallbackMethode majIdPrescIdentite;
        public Structures_publiques_services.BasicCallbackMethode majIdPresc;
        public Structures_publiques_services.BasicCallbackMethode majIdPrescGeneric;        
        /// <summary>
        /// Invoked after a reader is added, removed or dropped on error, and when a client pipe
        /// thread starts, so the caller can refresh its reader list.
        /// </summary>
        public Structures_publiques_services.BasicCallbackMethode rafraichirLecteursSeries;

        /// <summary>
        /// Created unstarted in AjouterLecteurQrCode, so IsAlive is false until the AMC branch
        /// starts a replacement thread.
        /// </summary>
        Thread thrGenerique;

        /// <summary>
        /// Upper-cases the one-character code and maps it, so "g" and "G" both give "MEDG" and "2"
        /// gives "AMO"; any unlisted code gives "". A null argument throws on ToUpper.
        /// </summary>
        public static string GetDomaineConventionQrCode(string strDom)
        {

            switch (strDom.ToUpper())
            {
                case "I":
                    return "AMI";
                case "K":
                    return "AMM";
                case "Y":
                    return "AMY";
                case "2":
                    return "AMO";
                case "3":
                    return "AMP";
                case "A":
                    return "AUDI";
                case "C":
                    return "CSTE";
                case "D":
                    return "DENT";
                case "E":
                    return "EXTE";
                case "H":
                    return "HOSP";
                case "L":
                    return "LABO";
                case "1":
                    return "LPPS";
                case "G":
                    return "MEDG";
                case "S":
                    return "MEDS";
                case "O":
                    return "OPTI";
                case "P":
                    return "PHAR";
                case "R":
                    return "RADL";
                case "F":
                    return "SAGE";
                case "T":
                    return "TRAN";
            }

            return "";
        }

        /// <summary>
        /// Collects leading letters (accented ones included), digits, spaces and hyphens, and stops
        /// at the first other character such as a closing quote. Example: "ABC DEF\",..." returns
        /// "ABC DEF". This is how the ePrescription parser reads a JSON string value without a JSON
        /// library.
        /// </summary>
        private string lireChaine(string str)
        {
            string ret = "";

            for (int i = 0; i < str.Length; i++)
            {
                if (!Char.IsLetter(str[i]) && !Char.IsDigit(str[i]) && str[i] != ' ' && str[i] != '-') break;
                ret += str[i].ToString();
            }

            str = str.Substring(ret.Length);

            return ret;
        }

        /// <summary>
        /// Accepts digits anywhere, a '-' only as the first character, and ',' or '.' only after
        /// the first character; it stops at the first other character. Example: "2.0}" returns
        /// "2.0", and "-5x" returns "-5".
        /// </summary>
        private string lireNombre(string str)
        {
            string ret = "";

            for (int i = 0; i < str.Length; i++)
            {
                if (!Char.IsDigit(str[i]) && ((i != 0 || str[i] != '-') && (i <= 0 || (str[i] != ',' && str[i] != '.')))) break;
                ret += str[i].ToString();
            }

            str = str.Substring(ret.Length);

            return ret;
        }

        /// <summary>
        /// Returns false for null or empty input; otherwise true only when every character is a
        /// digit, '-', '.' or ','. So "12.5" and even "-" count as numeric, while "12a" does not.
        /// </summary>
        private static bool IsNumeric(string str)
        {
            if (string.IsNullOrEmpty(str) == true)
            {
                return false;
            }
            foreach (char c in str)
            {
                if (!Char.IsDigit(c) && c != '-' && c != '.' && c != ',')
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Body of thrGenerique. It runs majIdPrescGeneric off the reading thread, and any
        /// exception, including a null delegate, ends the thread without being reported.
        /// </summary>
        private void CallRetourGenerique()
        {
            try
            {
                majIdPrescGeneric();
            }
            catch (Exception e)
            {

            }
        }

        /// <summary>
        /// Describes the reader currently bound. Besides identifying it, a non-null instance keeps
        /// both pipe loops alive, and clearing it lets them end on their next pass.
        /// </summary>
        public class InfosLecteurQrCodeStruct
        {
            public string portCom { get; set; }
            public string caption { get; set; }
            public string deviceId { get; set; }
            public string mgmt {  get; set; }
        }

        /// <summary>
        /// One entry per server pipe instance: the process id the client sends as its first line,
        /// and the event DataReceivedCommun_Camera_Lect_QrCode or the keep-alive timer sets to make
        /// that pipe's thread write.
        /// </summary>
        public class infoPipe
        {
            public Int32 processId;
            public AutoResetEvent signalPipe;

        }

        /// <summary>
        /// Created on the server thread by GereMessageSerieSortie and read from the serial, timer
        /// and pipe threads; getProcessConcerne iterates it, so it has to exist before routing is
        /// attempted.
        /// </summary>
        Dictionary<NamedPipeServerStream, infoPipe> serverPipes;
        /// <summary>
        /// Always the latest listening instance. OnClientConnected reads it before calling
        /// ServerConnectToPipe, which replaces it with the next listener.
        /// </summary>
        NamedPipeServerStream serverPipe;

        public static int CompteurAffichages;
        /// <summary>
        /// Last pipe client chosen by the foreground window; scans keep going to it while focus is
        /// on an unrelated window. Zero means the scan is parsed in this process.
        /// </summary>
        public int lastProcessId;
        public InfosLecteurQrCodeStruct infosLecteurQrCode;
        public class InfosCarteIdentiteClass
        {
            public string typeCarte = "";
            public string numCarte = "";
            public string nomFamille = "";
            public string nomUtilise = "";
            public string nomEpoux = "";
            public string prenom = "";
            public string prenoms = "";
            public string nationalite = "";
            public string genre = "";
            public DateTime? dateDeNaissance = null;
            public string paysNaissance = "";
            public DateTime? dateEmission;
            public DateTime? dateSignature;
            public string typeDocument = "";
            public string ins = "";
            public string insOID = "";
            public string lieuNaissance = "";
        }

        public InfosCarteIdentiteClass infosIdentite;
        /// <summary>
        /// Stores one tagged identity value and returns the offset in valeur where the next
        /// two-character tag starts, or valeur.Length when the value takes up the rest. Example:
        /// type "S1" with valeur "123456789012345S2..." stores the first 15 characters as ins and
        /// returns 15, so lireIdentite reads "S2" next. Unknown tags return valeur.Length, which
        /// drops the rest of the segment.
        /// </summary>
        private int gereTypeIdentite(string type,string valeur)
        {
            int posSuite = valeur.Length;
            // First names run up to the "S4" tag when it appears in the same segment; without it
            // the whole value is kept.
            if (type == "60" || type == "S3")
            {
                int pos = valeur.IndexOf("S4");
                if (pos >= 0)
                {
                    infosIdentite.prenoms = valeur.Substring(0, pos);
                    posSuite = pos;
                }
                else
                {
                    infosIdentite.prenoms = valeur;
                }
            }
            else if (type == "61")
            {
                infosIdentite.prenom = valeur;
            }
            else if (type == "62" || type == "S4")
            {
                // Family name runs up to the "S5" tag, which holds the one-character sex value.
                int pos = valeur.IndexOf("S5");
                if (pos >= 0)
                {
                    infosIdentite.nomFamille = valeur.Substring(0, pos);
                    posSuite = pos;
                }
                else
                {
                    infosIdentite.nomFamille = valeur;
                }
            }
            else if (type == "63")
            {
                infosIdentite.nomUtilise = valeur;
            }
            else if (type == "64")
            {
                infosIdentite.nomEpoux = valeur;
            }
            else if (type == "65")
            {
                // A card type starting with 'P' uses one character and any other uses two. An
                // empty valeur throws here, and the outer catch in LireTexteQrCode ends the parse.
                if (valeur[0] == 'P')
                {
                    infosIdentite.typeCarte = "P";
                    posSuite = 1;
                }
                else
                {
                    infosIdentite.typeCarte = valeur.Substring(0, 2);
                    posSuite = 2;
                }
            }
            else if (type == "66")
            {
                infosIdentite.numCarte = valeur;
            }
            else if (type == "67")
            {
                infosIdentite.nationalite = valeur.Substring(0, 2);
                posSuite = 2;
            }
            else if (type == "68" || type == "S5")
            {
                infosIdentite.genre = valeur.Substring(0, 1);
                posSuite = 1;
            }
            else if (type == "69")
            {
                // Fixed eight-character day-month-year; ParseExact throws on any other layout,
                // which ends the whole parse through the outer catch.
                infosIdentite.dateDeNaissance = DateTime.ParseExact(valeur.Substring(0, 8), "ddMMyyyy", null);
                posSuite = 8;
            }
            else if (type == "6C")
            {
                infosIdentite.paysNaissance = valeur.Substring(0, 2);
                posSuite = 2;
            }
            else if (type == "S1")
            {
                // Takes exactly 15 characters; a shorter value throws.
                infosIdentite.ins = valeur.Substring(0, 15);
                posSuite = 15;
            }
            else if (type == "S2")
            {
                // Copies characters up to the first letter, which starts the next tag. If no
                // letter follows, posSuite stays at valeur.Length and the whole value is the OID.
                infosIdentite.insOID = "";
                for (int i = 0; i < valeur.Length; i++)
                {
                    if (Char.IsLetter(valeur[i]))
                    {
                        posSuite = i;
                        break;
                    }
                    infosIdentite.insOID += valeur[i].ToString();
                }
            }
            else if (type == "S6")
            {
                // Ten-character date with hyphens, a different layout from tag "69".
                infosIdentite.dateDeNaissance = DateTime.ParseExact(valeur.Substring(0, 10), "dd-MM-yyyy", null);
                posSuite = 10;
            }
            else if (type == "S7")
            {
                infosIdentite.lieuNaissance = valeur;
            }


            return posSuite;
        }

        /// <summary>
        /// Reads four hex digits as a day count added to 2000-01-01; "FFFF" means no date. Example:
        /// "000A" is 10, so the result is 10 days after the base date. Text that is not hex makes
        /// Convert throw.
        /// </summary>
        private DateTime? getDateFromDateStrId(string dateStr)
        {
            if (dateStr == "FFFF") return null;
            DateTime debut = new DateTime(2000, 1, 1);
            int duree = Convert.ToInt32(dateStr, 16);
            return debut.AddDays(duree);
        }

        /// <summary>
        /// Splits on the ASCII group separator 0x1D. Each segment starts with a two-character tag,
        /// and the inner loop keeps cutting tags out of the remaining value while gereTypeIdentite
        /// reports unread text. A segment shorter than two characters throws from Substring.
        /// </summary>
        private void lireIdentite(string strReste)
        {
            var lstSegmentIdentite = strReste.Split('\x1D');
            for (int i = 0; i < lstSegmentIdentite.Length; i++)
            {
                string type = lstSegmentIdentite[i].Substring(0, 2);
                string valeur = lstSegmentIdentite[i].Substring(2);
                int posSuite = gereTypeIdentite(type, valeur);
                while (posSuite < valeur.Length)
                {
                    type = valeur.Substring(posSuite, 2);
                    valeur = valeur.Substring(posSuite + 2);
                    posSuite = gereTypeIdentite(type, valeur);
                }
            }
        }

        /// <summary>
        /// texteQrCode and textTest are two renderings of the same scan; branches test prefixes on
        /// textTest and some fall back to it when texteQrCode lacks the expected marker. Every
        /// exception is swallowed, so a malformed scan ends silently, possibly after a callback has
        /// already run.
        /// </summary>
        public void LireTexteQrCode(string texteQrCode, string textTest)
        {

            try
            {
                // Reset first so that a callback fired for a non-identity scan does not see
                // identity data from an earlier scan.
                infosIdentite = null;
                if (type == typeLecture.INS || (type == typeLecture.generique && textTest.StartsWith("IS")))
                {
                    infosIdentite = new InfosCarteIdentiteClass();
                    infosIdentite.typeCarte = "INS";
                    // Identity data starts at the first "S1" tag. If texteQrCode lacks it,
                    // textTest is used; if neither has it, Substring(-1) throws and the outer
                    // catch ends the parse.
                    int posDebut = texteQrCode.IndexOf("S1");
                    if (posDebut == -1)
                    {
                        texteQrCode = textTest;
                        posDebut = texteQrCode.IndexOf("S1");
                    }
                    string refBase = texteQrCode.Substring(posDebut);
                    lireIdentite(refBase);
                    if (majIdPrescIdentite != null)
                    {
                        majIdPrescIdentite();
                    }
                    return;
                }
                else if (type == typeLecture.CarteIdentite || (type == typeLecture.generique && textTest.StartsWith("DC")))
                {
                    infosIdentite = new InfosCarteIdentiteClass();
                    // Fixed-width header: characters 2–3, 4–7, 8–11, then two 4-hex-digit dates at
                    // 12 and 16 and a two-character document type at 20. Only the dates and the
                    // type are stored.
                    string categorie = texteQrCode.Substring(2, 2);
                    string autorite_emetrice = texteQrCode.Substring(4, 4);
                    string organisme_emetteur = texteQrCode.Substring(8, 4);
                    DateTime? date_emission = getDateFromDateStrId(texteQrCode.Substring(12, 4));
                    DateTime? date_signature_cryptographique = getDateFromDateStrId(texteQrCode.Substring(16, 4));
                    string typeDocument = texteQrCode.Substring(20, 2);
                    infosIdentite.dateEmission = date_emission;
                    infosIdentite.dateSignature = date_signature_cryptographique;
                    infosIdentite.typeDocument = typeDocument;
                    // Skipping only the first two characters of the "FR60" match leaves "60" at
                    // the start, so lireIdentite reads it as the first-names tag.
                    int posDebut = texteQrCode.IndexOf("FR60");
                    string refBase = texteQrCode.Substring(posDebut + 2);
                    lireIdentite(refBase);
                    if (majIdPrescIdentite != null)
                    {
                        majIdPrescIdentite();
                    }
                    return;
                }
                else if (type == typeLecture.ePrescription || (type == typeLecture.generique && textTest.StartsWith("{\"S\":{")))
                {
                    infosIdentite = new InfosCarteIdentiteClass();
                    infosIdentite.typeCarte = "ePrescription";
                    string pref = "{\"S\":{\"V\":";
                    // Switches to textTest only when it carries the expected JSON prefix and
                    // texteQrCode does not.
                    if (textTest.Length >= pref.Length)
                    {
                        if (textTest.Substring(0, pref.Length) == pref)
                        {
                            if (texteQrCode.Length < pref.Length || texteQrCode.Substring(0, pref.Length) != pref)
                            {
                                texteQrCode = textTest;
                            }
                        }
                    }

                    // pos + 4 skips the three characters "V" with its quotes plus the colon. Only
                    // version 2 is accepted; a missing "V" key skips the check.
                    int pos = texteQrCode.IndexOf("\"V\"");
                    if (pos > 0)
                    {
                        double version = double.Parse(lireNombre(texteQrCode.Substring(pos + 4)));
                        if (version != 2)
                        {
                            messageErreur=("Les données du code 2D ne sont pas exploitables : numéro de version " + version + " incompatible");
                            try
                            {
                                majIdPresc();
                            }
                            catch
                            {

                            }
                            return;
                        }
                    }

                    // posNom + 5 skips "N", its quotes, the colon and the opening quote of the
                    // value. The value must be at least 90 characters before trimming; a shorter
                    // one sets the error and calls majIdPresc but parsing continues, so one scan
                    // can invoke the callback several times.
                    int posNom = texteQrCode.IndexOf("\"N\"");
                    if (posNom > 0)
                    {
                        infosIdentite.nomFamille = lireChaine(texteQrCode.Substring(posNom + 5));

                        if (infosIdentite.nomFamille.Length < 90)
                        {
                            messageErreur=("Les données du code 2D ne sont pas exploitables : nom du patient doit etre au minimum de 90 caractères (ici : " + infosIdentite.nomFamille.Length + " )");
                            try
                            {
                                majIdPresc();
                            }
                            catch
                            {

                            }
                        }
                        else
                        {
                            infosIdentite.nomFamille = infosIdentite.nomFamille.Trim();
                        }
                    }


                    // The search starts at the name's position so the "P" key found is the one
                    // after "N". When no name key exists, the -1 start index makes IndexOf throw
                    // and the outer catch ends the parse.
                    int posPrenom = texteQrCode.IndexOf("\"P\"", posNom);
                    if (posPrenom > 0)
                    {
                        infosIdentite.prenoms = lireChaine(texteQrCode.Substring(posPrenom + 5));

                        if (infosIdentite.prenoms.Length < 90)
                        {
                            messageErreur=("Les données du code 2D ne sont pas exploitables : prénom du patient doit etre au minimum de 90 caractères (ici : " + infosIdentite.prenoms.Length + " )");
                            try
                            {
                                majIdPresc();
                            }
                            catch
                            {

                            }
                        }
                        else
                        {
                            infosIdentite.prenoms = infosIdentite.prenoms.Trim();
                            infosIdentite.prenom = infosIdentite.prenoms;
                        }
                    }


                    // Parsed with the current culture; if parsing fails, dateDeNaissance stays
                    // null.
                    int posDDN = texteQrCode.IndexOf("\"D\"", posPrenom);
                    if (posDDN > 0)
                    {
                        if (DateTime.TryParse(lireChaine(texteQrCode.Substring(posDDN + 5)), out DateTime ddn))
                        {
                            infosIdentite.dateDeNaissance = ddn;
                        }
                    }

                    // posID + 6 skips "ID", its quotes, the colon and the opening quote.
                    int posID = texteQrCode.IndexOf("\"ID\"");
                    if (posID > 0)
                        idPresc = lireChaine(texteQrCode.Substring(posID + 6));

                    // Exactly 18 characters are accepted. Both branches call majIdPresc, and the
                    // error branch sets messageErreur first so the callback can tell the two
                    // apart.
                    if (idPresc.Length == 18)
                    {
                        try
                        {
                            majIdPresc();
                        }
                        catch
                        { }

                    }
                    else
                    {
                        messageErreur=("Les données du code 2D ne sont pas exploitables : id prescription " + idPresc + " incompatible (longeur 18 caractères)");
                        try
                        {
                            majIdPresc();
                        }
                        catch
                        { }
                    }
                }
                else if (type == typeLecture.Medicament || (type == typeLecture.generique && textTest.StartsWith("01")))
                {
                    // If the first 16 characters of textTest are numeric and those of texteQrCode
                    // are not, textTest is parsed instead. Text shorter than 16 characters throws
                    // here.
                    if (IsNumeric(textTest.Substring(0, 16)) && !IsNumeric(texteQrCode.Substring(0, 16)))
                    {
                        texteQrCode = textTest;
                    }

                    // Strings.Mid is 1-based, so the scan starts at 1. Each pass reads a
                    // two-character identifier and then its value: "01" takes 14 characters, "17"
                    // takes 6, and "10" takes the lot. An unknown identifier advances only 2
                    // characters. Example: "01" + 14 digits + "17" + 6 digits + "10AB12" gives
                    // cip, datePeremption and numeroLot "AB12".
                    int i = 1;
                    while (i < texteQrCode.Length)
                    {
                        string champ = Strings.Mid(texteQrCode, i, 2);
                        i += 2;
                        if (champ == "01")
                        {
                            cip = Strings.Mid(texteQrCode, i, 14);
                            i += 14;
                        }
                        else if (champ == "17")
                        {
                            datePeremption = Strings.Mid(texteQrCode, i, 6);
                            i += 6;
                        }
                        else if (champ == "10")
                        {
                            string temp = Strings.Mid(texteQrCode, i);
                            temp = temp.Replace("\r", "").Replace("\n", "").Trim();
                            // The lot is the remainder once CR/LF are removed if that remainder is
                            // shorter than 6 characters; otherwise exactly 6 characters are taken.
                            if (temp.Length < 6)
                            {
                                numeroLot = temp;
                                i += temp.Length;
                            }
                            else
                            {
                                numeroLot = Strings.Mid(texteQrCode, i, 6);
                                i += 6;
                            }
                        }
                    }
                    // The callback fires only when cip holds a value.
                    if (!string.IsNullOrEmpty(cip))
                    {
                        try
                        {
                            majIdPresc();
                        }
                        catch
                        { }
                    }
                }
                else if (type == typeLecture.APCV || (type == typeLecture.generique && Strings.Left(textTest, 6) == "PB83N8"))
                {
                    // The token is the raw textTest, without any decoding.
                    tokenVitale = textTest;
                    if (tokenVitale.Length > 0 && majIdPrescAPCV != null)
                    {
                        majIdPrescAPCV(tokenVitale);
                    }
                }
                else if (type == typeLecture.AMC || (type == typeLecture.generique && textTest.StartsWith("AMC")))
                {
                    // Uses textTest unless texteQrCode contains both '#' and '/'. Fields 2, 3 and
                    // 4 give the AMC number, CSR and member number. A member number longer than 8
                    // characters is cleared.
                    if (!texteQrCode.Contains("#") || !texteQrCode.Contains("/"))
                    {
                        texteQrCode = textTest;
                    }

                    string[] infos = texteQrCode.Split('#');
                    infosAMC.numeroAMC = infos[2];
                    infosAMC.CSR = infos[3];
                    infosAMC.numeroAdherent = infos[4];

                    if (infosAMC.numeroAdherent.Length > 8)
                    {
                        infosAMC.numeroAdherent = "";
                    }

                    // Fields 5 and beyond are joined back with '#' and cut at the first '/'.
                    // Example: "AMC#x#N#C#M#ABC#D/E" gives typeConvention "ABC#D". Fewer than six
                    // fields, or no '/', throws.
                    string typeConstruit = infos[5];
                    for (int i = 6; i < infos.Length; i++)
                    {
                        typeConstruit += "#" + infos[i];
                    }
                    int pos = typeConstruit.IndexOf("/");
                    infosAMC.typeConvention = typeConstruit.Substring(0, pos);

                    // While the thread started by an earlier AMC scan is still running, the
                    // callback is called directly on this thread. Otherwise majIdPresc is copied
                    // to majIdPrescGeneric and run on a new background thread so the reading
                    // thread returns immediately.
                    if (majIdPresc != null)
                    {
                        if (thrGenerique.IsAlive)
                        {
                            if (typeLectureGeneric == typeLecture.AMC)
                            {
                                if (majIdPrescAMC != null)
                                {
                                    majIdPrescAMC();
                                }
                                else
                                {
                                    majIdPresc();
                                }
                            }
                        }
                        else
                        {
                            typeLectureGeneric = typeLecture.AMC;
                            majIdPrescGeneric = majIdPresc;

                            thrGenerique = new Thread(new ThreadStart(CallRetourGenerique));
                            thrGenerique.IsBackground = true;
                            thrGenerique.Start();
                        }
                    }
                }
                else if (type == typeLecture.generique && textTest.StartsWith("http"))
                {
                    try
                    {
                        // Only absolute http or https URIs are started, with the URL as the
                        // process file name; any failure is ignored.
                        if (Uri.TryCreate(textTest, UriKind.Absolute, out Uri lien)
                            && (lien.Scheme == Uri.UriSchemeHttp || lien.Scheme == Uri.UriSchemeHttps))
                        {
                            Process senderProcess = new Process
                            {
                                StartInfo = { FileName = lien.AbsoluteUri, Arguments = "" },
                                EnableRaisingEvents = false
                            };

                            senderProcess.Start();
                        }
                    }
                    catch
                    {

                    }
                }
                else if (type == typeLecture.generique && IsNumeric(textTest))
                {
                    // Only 11- or 12-digit values are kept. Example: "12345678901" becomes
                    // "812345678901". Other lengths are ignored without a callback.
                    if (textTest.Length == 11 || textTest.Length == 12)
                    {
                        if (textTest.Length == 11)
                        {
                            textTest = "8" + textTest;
                        }

                        rpps = textTest;
                        try
                        {
                            majIdPresc();
                        }
                        catch
                        { }
                    }
                }
            }
            catch
            {

            }


            texteQrCode = texteQrCode;
        }

        /// <summary>
        /// Rewrites each character through a fixed table and keeps no state. Explicit pairs come
        /// first. Letters in the listed ranges, which exclude a, m, q, w and z and their capitals,
        /// pass through unchanged. Remaining characters are matched by code point. Any unmapped
        /// character becomes "?code?", so '#' (35) gives "?35?". Example: "¨%Q%" gives {"A".
        /// </summary>
        public static string TraduireCodeBarre(string entree)
        {
            StringBuilder sb = new StringBuilder();

            for (int i = 0; i < entree.Length; i++)
            {
                string car = entree.Substring(i, 1);
                switch (car)
                {
                    case "¨":
                        sb.Append("{");
                        continue;
                    case "£":
                        sb.Append("}");
                        continue;
                    case "%":
                        sb.Append("\"");
                        continue;
                    case "a":
                        sb.Append("q");
                        continue;
                    case "m":
                        sb.Append(";");
                        continue;
                    case ",":
                        sb.Append("m");
                        continue;
                    case "q":
                        sb.Append("a");
                        continue;
                    case "w":
                        sb.Append("z");
                        continue;
                    case "z":
                        sb.Append("w");
                        continue;
                    case "M":
                        sb.Append(":");
                        continue;
                    case "Q":
                        sb.Append("A");
                        continue;
                    case "W":
                        sb.Append("Z");
                        continue;
                    case "Z":
                        sb.Append("W");
                        continue;
                    case ";":
                        sb.Append(",");
                        continue;
                    case "?":
                        sb.Append("M");
                        continue;
                    case "è":
                        sb.Append("7");
                        continue;
                    case "é":
                        sb.Append("2");
                        continue;
                    case "ç":
                        sb.Append("9");
                        continue;
                    case "+":
                    case "=":
                        sb.Append(car);
                        continue;
                }
                // Reached only when the first switch did not match, because each of its cases ends
                // with continue.
                char carC = car[0];
                if ((carC >= 'b' && carC <= 'l') || (carC >= 'n' && carC <= 'p') || (carC >= 'r' && carC <= 'v') ||
                   (carC >= 'x' && carC <= 'y') || (carC >= 'B' && carC <= 'L') || (carC >= 'N' && carC <= 'P') ||
                   (carC >= 'R' && carC <= 'V') || (carC >= 'X' && carC <= 'Y'))
                {
                    sb.Append(car);
                    continue;
                }
                
                // The break statements here leave only this switch, and the loop moves to the next
                // character.
                switch ((int)carC)
                {
                    case 32:
                        sb.Append(" ");
                        break;
                    case 33:
                        sb.Append("/");
                        break;
                    case 34:
                        sb.Append("3");
                        break;
                    case 38:
                        sb.Append("1");
                        break;
                    case 39:
                        sb.Append("4");
                        break;
                    case 40:
                        sb.Append("5");
                        break;
                    case 41:
                        sb.Append("-");
                        break;
                    case 45:
                        sb.Append("6");
                        break;
                    case 48:
                        sb.Append(")");
                        break;
                    case 49:
                        sb.Append("!");
                        break;
                    case 50:
                        sb.Append("@");
                        break;
                    case 51:
                        sb.Append("#");
                        break;
                    case 52:
                        sb.Append("$");
                        break;
                    case 53:
                        sb.Append("%");
                        break;
                    case 55:
                        sb.Append("&");
                        break;
                    case 56:
                        sb.Append("*");
                        break;
                    case 58:
                        sb.Append(".");
                        break;
                    case 59:
                        sb.Append(",");
                        break;
                    case 95:
                        sb.Append("8");
                        break;
                    case 224:
                        sb.Append("0");
                        break;
                    case 231:
                        sb.Append("9");
                        break;
                    case 232:
                        sb.Append("7");
                        break;
                    case 233:
                        sb.Append("2");
                        break;
                    case 249:
                        sb.Append("'");
                        break;
                    case 13:
                        sb.Append('\r');
                        break;
                    case 10:                        
                            sb.Append('\n');
                        break;
                    default:
                        sb.Append("?").Append((int)carC).Append("?");
                        break;
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Finds the process that owns the foreground window. A registered pipe client becomes
        /// lastProcessId and gets the scan; this process's own window resets the target to 0 (parse
        /// locally); any other window, or no window at all, keeps the previous target. Requires
        /// serverPipes to exist.
        /// </summary>
        private int getProcessConcerne()
        {
            IntPtr hwnd = DeclareCS32.GetForegroundWindow();
            if (hwnd == IntPtr.Zero)
            {
                return lastProcessId;
            }
            int processId;
            DeclareCS32.GetWindowThreadProcessId(hwnd, out processId);

            foreach (infoPipe info in serverPipes.Values)
            {
                if (info.processId == processId)
                {
                    lastProcessId = processId;
                    return processId;
                }
            }

            int programmeEnCours = Process.GetCurrentProcess().Id;

            if (processId == programmeEnCours)
            {
                lastProcessId = 0;
                return 0;
            }

            return lastProcessId;
        }

        private void DataReceivedCommun_Camera_Lect_QrCode(string data)
        {
            // Zero means no pipe client is focused, so the scan is parsed here with the same text
            // as both arguments.
            int processId = getProcessConcerne();

            if (processId == 0)
            {
                data = data.Replace("\r", "").Replace("\n", "");

                LireTexteQrCode(data, data);
                return;
            }

            // Stopping and starting the timer delays the next keep-alive by a full interval after
            // real data.
            keepAlive.Stop();
            keepAlive.Start();

            // Only one pending message is held; a second scan before the pipe thread writes
            // replaces the first.
            messageSerieARenvoyer = data;

            // Sets the event of each pipe registered with the target process id; OnClientConnected
            // then writes and clears the message.
            for (int i = 0; i < serverPipes.Count; i++)
            {
                if (serverPipes.ElementAt(i).Value.processId == processId)
                {
                    serverPipes.ElementAt(i).Value.signalPipe.Set();
                }
            }
        }

        /// <summary>
        /// Reads whatever the port has buffered. For readers other than the two listed device ids,
        /// it then polls every 10 ms while bytes remain, so a code delivered in chunks arrives as
        /// one string. On failure it drops the port and reader info and asks the caller to rescan;
        /// clearing infosLecteurQrCode also ends the pipe loops.
        /// </summary>
        private void DataReceivedQrCode_Interne(typeLecture type)
        {

            try
            {

                // This process now reads the port itself, so its client pipe thread is aborted.
                if (thrPipeIn != null)
                {
                    thrPipeIn.Abort();
                    thrPipeIn = null;
                }

                string data = port.ReadExisting();
                int i = 1;
                if (!infosLecteurQrCode.deviceId.Contains("VID_0E0F&PID_0004") && !infosLecteurQrCode.deviceId.Contains("VID_AC90&PID_3003"))
                {
                    Thread.Sleep(10);
                    while (port.BytesToRead > 0)
                    {
                        data += port.ReadExisting();
                        i++;
                        Thread.Sleep(10);
                    }
                }

                data = data.Replace("\r", "");

                DataReceivedCommun_Camera_Lect_QrCode(data);
            }
            catch (Exception e)
            {
                // on reset le lecteur car bug
                CommonServices.Log(e.Message);
                port = null;
                infosLecteurQrCode = null;
                if (rafraichirLecteursSeries != null)
                {
                    rafraichirLecteursSeries();
                }
            }
        }

        /// <summary>
        /// Serial DataReceived handler for the generic port; it runs on a thread owned by
        /// SerialPort.
        /// </summary>
        public void DataReceivedQrCode(object eventSender, SerialDataReceivedEventArgs eventArgs)
        {
            DataReceivedQrCode_Interne(LectQrCode.typeLecture.generique);
        }

        public void DataReceivedQrCodeAMC(object eventSender, SerialDataReceivedEventArgs eventArgs)
        {
            DataReceivedQrCode_Interne(LectQrCode.typeLecture.AMC);
        }

        /// <summary>
        /// Doubles backslashes and escapes quotes so the PNP id can sit inside a WQL string
        /// literal, and returns the first Win32_PnPEntity found, or null when there is none.
        /// </summary>
        public ManagementObject GetPNPManagementObjectFromSerialDevice(ManagementBaseObject serialDevice)
        {
            // Get the PNPDeviceID of the serial device
            string pnpDeviceID = serialDevice["PNPDeviceID"].ToString();

            // Format the PNPDeviceID to match the Win32_PnPEntity DeviceID
            string formattedDeviceID = pnpDeviceID.Replace("\\", "\\\\").Replace("'", "\\'");

            // Query Win32_PnPEntity using the formatted DeviceID
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(
                "SELECT * FROM Win32_PnPEntity WHERE DeviceID = '" + formattedDeviceID + "'");

            // Get the corresponding Win32_PnPEntity object
            foreach (ManagementBaseObject pnpDevice in searcher.Get())
            {
                return pnpDevice as ManagementObject;
            }

            // No matching device found
            return null;
        }

        /// <summary>
        /// Clears the current reader before binding, so while HandleManagementObject runs the pipe
        /// loops see no reader.
        /// </summary>
        public void ajouterLecteurQrCode( ManagementBaseObject serialDevice)
        {
            infosLecteurQrCode = null;
            HandleManagementObject(ref port, serialDevice, DataReceivedQrCode);
            if (rafraichirLecteursSeries != null)
            {
                rafraichirLecteursSeries();
            }
        }

        public void DeviceInserted(object sender, EventArrivedEventArgs e)
        {
            // For a WMI instance event, TargetInstance is the Win32_SerialPort that appeared; this
            // handler runs on the watcher's thread.
            ManagementBaseObject serialDevice = (ManagementBaseObject)e.NewEvent["TargetInstance"];
            if (EstLecteurQrCode(serialDevice))
            {
                ajouterLecteurQrCode(serialDevice);
            }
        }

        void DeviceRemoved(object sender, EventArrivedEventArgs e)
        {
            ManagementBaseObject serialDevice = (ManagementBaseObject)e.NewEvent["TargetInstance"];

            // Resources are released only when the removed device matches the bound reader by both
            // caption and device id, but the reader info is cleared for any recognized reader that
            // disappears.
            if (EstLecteurQrCode(serialDevice))
            {
                string caption = GetCaption(serialDevice);
                string deviceId = GetDeviceId(serialDevice);

                if (infosLecteurQrCode != null)
                {
                    if (infosLecteurQrCode.caption == caption && infosLecteurQrCode.deviceId == deviceId)
                    {
                        LibererResourcesLecteur();
                    }
                }

                infosLecteurQrCode = null;
                if (rafraichirLecteursSeries != null)
                {
                    rafraichirLecteursSeries();
                }
            }
        }

        public void InitialiserGestionQrCode(Structures_publiques_services.BasicCallbackMethode rafraichirLecteursSeriesCallback)
        {
            rafraichirLecteursSeries = rafraichirLecteursSeriesCallback;
            try
            {
                // WITHIN 2 makes WMI poll for new and removed serial ports every 2 seconds.
                // Failures to start either watcher are only logged.
                ManagementEventWatcher insertWatcher = new ManagementEventWatcher(new WqlEventQuery("SELECT * FROM __InstanceCreationEvent WITHIN 2 " + "WHERE TargetInstance ISA 'Win32_SerialPort'"));
                ManagementEventWatcher removeWatcher = new ManagementEventWatcher(new WqlEventQuery("SELECT * FROM __InstanceDeletionEvent WITHIN 2 " + "WHERE TargetInstance ISA 'Win32_SerialPort'"));

                insertWatcher.EventArrived += new EventArrivedEventHandler(DeviceInserted);
                removeWatcher.EventArrived += new EventArrivedEventHandler(DeviceRemoved);

                insertWatcher.Options.Timeout = new TimeSpan(0, 0, 3);
                insertWatcher.Start();
                removeWatcher.Options.Timeout = new TimeSpan(0, 0, 3);
                removeWatcher.Start();
            }
            catch (Exception ex)
            {
                CommonServices.Log(ex.Message + Environment.NewLine + ex.StackTrace);
            }
        }

        public void EcouterLecteurQrCode(typeLecture type)
        {
            // Only generique binds the main port; every other type binds portAMC with the AMC
            // handler.
            if (type == typeLecture.generique)
            {
                EcouterLecteurQrCode_Interne(ref port, DataReceivedQrCode);
            }
            else
            {
                EcouterLecteurQrCode_Interne(ref portAMC, DataReceivedQrCodeAMC);
            }
        }

        public void ErrorPort(object sender, SerialErrorReceivedEventArgs err)
        {
            CommonServices.Log("Erreur port série : " + err.EventType.ToString());
        }

        public static bool EstLecteurQrCode(ManagementBaseObject usb)
        {
            string caption = GetCaption(usb);
            string deviceId = GetDeviceId(usb);
            string portCom = "";
            // Convenience overload that discards the extracted port name.
            return EstLecteurQrCode(deviceId, caption, out portCom);
        }

        public static ManagementObject GetSerialPortObjectFromDevice(string deviceId)
        {
            ManagementObject serialPort = null;

            // Backslashes are removed from both the argument and each PNPDeviceID before a
            // substring match; the first matching port is returned, or null.
            deviceId = deviceId.Replace("\\", "");

            // Query Win32_SerialPort
            ManagementObjectSearcher serialPortSearcher = new ManagementObjectSearcher("SELECT * FROM Win32_SerialPort");
            foreach (ManagementObject comPort in serialPortSearcher.Get())
            {
                string strPNP = comPort?["PNPDeviceID"]?.ToString() ?? "";

                if (strPNP.Replace("\\", "").Contains(deviceId))
                {
                    serialPort = comPort;
                    break;
                }
            }
            return serialPort;
        }

        /// <summary>
        /// Recognises readers by fixed device-id substrings. The port name comes from the last
        /// "(COM" in the caption, so "USB Serial Device (COM5)" gives "COM5". A matching device
        /// without "(COM" still returns true, with an empty portCom.
        /// </summary>
        public static bool EstLecteurQrCode(string deviceId, string caption,out string portCom)
        {
            portCom = string.Empty;

            //"VID_0812"
            // VID_AC90&PID_3003&MI_00
            // VID_2947&PID_0112&MI_02

            if (deviceId.Contains("VID_0812") || deviceId.Contains("VID_0E0F&PID_0004") || deviceId.Contains("VID_AC90&PID_3003") || deviceId.Contains("VID_2947&PID_0112&MI_02") || deviceId.Contains("VID_046D&PID_C52B&MI_02") || deviceId.Contains("VID_0F14&PID_003B"))
            {
                if (caption.Contains("(COM"))
                {
                    int pos = caption.LastIndexOf("(COM", StringComparison.Ordinal);
                    portCom = caption.Substring(pos).Replace("(", string.Empty).Replace(")", string.Empty);
                }
                return true;
            }
            return false;
        }

        public static string GetCaption(ManagementBaseObject usb)
        {
            string caption = string.Empty;
            try
            {
                // A missing property throws on some WMI classes; the empty catch leaves the
                // caption empty.
                if (usb["Caption"] != null) 
                {
                    caption = usb["Caption"].ToString();
                }
            }
            catch { }
            // This generic input-device caption is shared by many devices, so the device id is
            // appended to tell them apart when captions are compared.
            if (caption == "Périphérique d’entrée USB")
            {
                caption = caption +  "--------" + usb["deviceId"]?.ToString();
            }

            return caption;
        }

        /// <summary>
        /// Takes the quoted value after DeviceID=" and, when it contains "VID", keeps the text from
        /// "VID" up to the next backslash. Example: DeviceID="USB\VID_1234&amp;PID_5678\ABC" gives
        /// "VID_1234&amp;PID_5678". Returns the whole value when there is no "VID", and "" when
        /// there is no quoted DeviceID.
        /// </summary>
        public static string ExtractDeviceIdFromWmiPath(string wmiPath)
        {
            int startIndex = wmiPath.IndexOf("DeviceID=\"", StringComparison.OrdinalIgnoreCase);
            if (startIndex >= 0)
            {
                startIndex += "DeviceID=\"".Length;
                int endIndex = wmiPath.IndexOf("\"", startIndex);
                if (endIndex > startIndex)
                {
                    // Substring capturing DeviceID value
                    string deviceId = wmiPath.Substring(startIndex, (endIndex - startIndex));

                    // Extract VID and PID if inside DeviceID class property
                    int vidIndex = deviceId.IndexOf("VID");
                    if (vidIndex >= 0)
                    {
                        deviceId = deviceId.Substring(vidIndex);

                        int backslashIndex = deviceId.IndexOf("\\");
                        if (backslashIndex >= 0)
                        {
                            deviceId = deviceId.Substring(0, backslashIndex);
                        }
                    }
                    return deviceId;
                }
            }

            return ""; // Return an empty string if DeviceID couldn't be extracted
        }

        public static string GetDeviceId(ManagementBaseObject usb)
        {
            string deviceId = string.Empty;
            try
            {
                deviceId = usb["PNPDeviceID"].ToString();
            }
            catch { }

            // Falls back to the "deviceId" property; that read is not guarded, so an object with
            // neither property throws to the caller.
            if (deviceId.Length == 0)
            {
                deviceId = usb["deviceId"].ToString();
            }

            return deviceId;
        }

        /// <summary>
        /// The ref parameter lets the same code fill either port or portAMC. Every device examined
        /// is logged. Returns true only when the device is a known reader and AjouterLecteurQrCode
        /// succeeded; exceptions are logged and give false.
        /// </summary>
        public bool HandleManagementObject(ref SerialPort port, ManagementBaseObject usb, SerialDataReceivedEventHandler callBack)
        {
            try
            {
                string mgmt = usb.ToString();
                string caption = GetCaption(usb);
                string deviceId = GetDeviceId(usb);
                string portCom;

                bool estQrCode = EstLecteurQrCode(deviceId, caption, out portCom);

                CommonServices.Log("Device : " + caption + " ,deviceId = " + deviceId);

                if (estQrCode)
                {
                    InfosLecteurQrCodeStruct infosLecteur = new InfosLecteurQrCodeStruct() { mgmt = mgmt, portCom = portCom, caption = caption, deviceId = deviceId };
                    if (AjouterLecteurQrCode(ref port, infosLecteur, callBack))
                    {
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                CommonServices.Log(ex.Message);
            }

            return false;;
        }

        /// <summary>
        /// Starts a thread that creates the next listening instance. It is kept in listBw so
        /// LibererResourcesLecteur can abort it.
        /// </summary>
        private void ServerConnectToPipe()
        {
            Thread bw = new Thread(new ThreadStart(GereMessageSerieSortieFin));
            listBw.Add(bw);
            bw.IsBackground = true;
            bw.Start();
        }

        /// <summary>
        /// Body of thrPipeOut: it creates a fresh dictionary, which drops entries from any earlier
        /// server session, and then the first listener.
        /// </summary>
        private void GereMessageSerieSortie()
        {
            serverPipes = new Dictionary<NamedPipeServerStream, infoPipe>();
            GereMessageSerieSortieFin();
        }

        private void GereMessageSerieSortieFin()
        {
            try
            {
                // Up to 50 instances may share the name, one per connected client process.
                // Asynchronous options are needed for BeginWaitForConnection.
                serverPipe = new NamedPipeServerStream(nomPipeQrCode, PipeDirection.InOut, 50, PipeTransmissionMode.Byte, PipeOptions.Asynchronous);

                try
                {
                    StreamWriter tmp  = new StreamWriter(serverPipe);
                    // The entry is added before any client connects, with process id 0 and no
                    // event, and is completed in OnClientConnected.
                    serverPipes.Add(serverPipe, new infoPipe());
                    // BeginWaitForConnection returns immediately, so this thread ends and
                    // OnClientConnected runs on a pool thread when a client arrives.
                    serverPipe.BeginWaitForConnection(OnClientConnected, null);
                }
                catch
                {

                }
            }
            catch
            {

            }

        }

        /// <summary>
        /// Completes the connection, reads the client's process id from the first line, then starts
        /// the next listener and serves this client: it waits on the event and writes the pending
        /// message. The loop ends when a write fails or, after a wake-up, when infosLecteurQrCode
        /// is null.
        /// </summary>
        void OnClientConnected(IAsyncResult ar)
        {
            try
            {
                serverPipe.EndWaitForConnection(ar);

                string buffer;
                StreamReader sr = new StreamReader(serverPipe);
                buffer = sr.ReadLine();
                // A null first line means the client closed at once, so the instance is dropped
                // and a new listener is started in its place.
                if (buffer == null)
                {
                    serverPipes.Remove(serverPipe);
                    ServerConnectToPipe();
                    return;
                }

                // The client writes its process id as the first line, and a non-numeric line
                // throws into the empty catch.
                serverPipes[serverPipe].processId = int.Parse(buffer);

                AutoResetEvent signalPipe = new AutoResetEvent(false);
                serverPipes[serverPipe].signalPipe = signalPipe;

                StreamWriter sw = new StreamWriter(serverPipe);

                // Called only after this instance's reader and writer exist, because it replaces
                // the serverPipe field.
                ServerConnectToPipe();

                while (infosLecteurQrCode != null)
                {
                    signalPipe.WaitOne();

                    if (!String.IsNullOrEmpty(messageSerieARenvoyer))
                    {
                        sw.WriteLine(messageSerieARenvoyer);
                        sw.Flush();
                        // Cleared after writing, so when several pipes are signalled together,
                        // only the thread that runs first writes the message.
                        messageSerieARenvoyer = "";
                    }
                }

            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// Single slot shared by the serial handler, the keep-alive timer and every server pipe
        /// thread.
        /// </summary>
        string messageSerieARenvoyer = "";
        List<Thread> listBw = new List<Thread>();

        /// <summary>
        /// Waits up to 500 ms for another process's pipe server. On success this process becomes a
        /// client and reads scans through the pipe; on failure it returns false, and
        /// AjouterLecteurQrCode then opens the port itself.
        /// </summary>
        public bool GereMessageSerieEntreeDebut()
        {
            try
            {
                clientPipe = new NamedPipeClientStream(".", nomPipeQrCode, PipeDirection.InOut, System.IO.Pipes.PipeOptions.None);

                clientPipe.Connect(500);

                thrPipeIn = new System.Threading.Thread(new ThreadStart(GereMessageSerieEntree));
                thrPipeIn.IsBackground = true;
                thrPipeIn.Start();

                return true;
            }
            catch (Exception e)
            {
                clientPipe = null;
                return false;
            }
        }

        /// <summary>
        /// Runs reader discovery again with the current type, so this process can take over the
        /// port once the pipe server has gone.
        /// </summary>
        private void RelanceQrCode()
        {
            EcouterLecteurQrCode(type);
        }

        /// <summary>
        /// Client side: it announces this process id, then parses every line except keep-alives
        /// until the server closes the pipe or the reader info is cleared. finAttendue becomes true
        /// after any line, keep-alives included, and a later close then triggers RelanceQrCode on a
        /// new thread.
        /// </summary>
        private void GereMessageSerieEntree()
        {
            bool finAttendue = false;

            try
            {
                if (rafraichirLecteursSeries != null)
                {
                    rafraichirLecteursSeries();
                }

                StreamWriter sw = new StreamWriter(clientPipe);
                sw.AutoFlush = true;
                // Must be the first line because the server parses it with int.Parse. AutoFlush
                // sends it at once.
                sw.WriteLine(Process.GetCurrentProcess().Id);

                using (StreamReader sr = new StreamReader(clientPipe))
                {
                    while (infosLecteurQrCode != null)
                    {
                        string buffer = sr.ReadLine();
                        if (buffer == null)
                        {
                            try
                            {
                                clientPipe.Close();
                            }
                            catch
                            {

                            }
                            clientPipe = null;
                            if (finAttendue)
                            {
                                new Thread(new ThreadStart(RelanceQrCode)) {IsBackground = true }.Start();
                            }

                            return;
                        }

                        finAttendue = true;

                        if (buffer != keepAliveMessage)
                        {
                            LireTexteQrCode(buffer, buffer);
                        }
                    }
                }
            }
            catch
            {
            }
            try
            {
                clientPipe.Close();
            }
            catch
            { }
            clientPipe = null;
        }

        public bool PipeCree()
        {
            // Returns true when the pipe name is absent from the \\.\pipe\ listing.
            return !System.IO.Directory.GetFiles(@"\\.\pipe\").Contains(@"\\.\pipe\QrCodePipe");
        }

        /// <summary>
        /// Server-side cleanup runs only when thrPipeOut exists: it disposes every pipe instance,
        /// empties the dictionary and aborts the listener and server threads. The client read
        /// thread is then aborted if present. Exceptions are swallowed.
        /// </summary>
        public void LibererResourcesLecteur()
        {
            try
            {
                if (thrPipeOut != null)
                {
                    foreach (KeyValuePair<NamedPipeServerStream, infoPipe> info in serverPipes)
                    {
                        info.Key.Dispose();
                    }

                    serverPipes.Clear();

                    foreach (Thread bw in listBw.ToList())
                    {
                        bw.Abort();
                        listBw.Remove(bw);
                    }

                    thrPipeOut.Abort();
                    thrPipeOut = null;
                }
            }
            catch
            {

            }

            if (thrPipeIn != null)
            {
                try
                {
                    thrPipeIn.Abort();
                }
                catch
                {

                }

                thrPipeIn = null;
            }
        }

        System.Threading.Thread thrPipeOut;
        System.Threading.Thread thrPipeIn;

        /// <summary>
        /// Releases the previous reader, prepares thrGenerique, then builds the port: 115200 baud
        /// for two device ids and 9600 otherwise, with DTR on, plus RTS for one id. It joins an
        /// existing pipe server if one answers. Otherwise it opens the port, starts the two-minute
        /// keep-alive and starts the pipe server thread.
        /// </summary>
        public bool AjouterLecteurQrCode(ref SerialPort port, InfosLecteurQrCodeStruct infosLecteur, SerialDataReceivedEventHandler callBack)
        {

            try
            {
                LibererResourcesLecteur();

                thrGenerique = new Thread(new ThreadStart(CallRetourGenerique));
                thrGenerique.IsBackground = true;

                if (infosLecteur.deviceId.Contains("VID_2947&PID_0112&MI_02") || infosLecteur.deviceId.Contains("VID_0812&PID_2005"))
                {
                    port = new SerialPort(infosLecteur.portCom, 115200, Parity.None, 8, StopBits.One);
                }
                else
                {
                    port = new SerialPort(infosLecteur.portCom, 9600, Parity.None, 8, StopBits.One);
                }
                if (infosLecteur.deviceId.Contains("VID_0812&PID_2005"))
                {
                    port.DtrEnable = true;
                    port.RtsEnable = true;
                }
                else
                {
                    port.DtrEnable = true;
                }

                port.DataReceived += callBack;
                port.ErrorReceived += new SerialErrorReceivedEventHandler(ErrorPort);

                // When another process already serves the pipe, the port is configured but never
                // opened here.
                if (GereMessageSerieEntreeDebut())
                {
                    infosLecteurQrCode = infosLecteur;
                }
                else
                {
                    port.Open();

                    infosLecteurQrCode = infosLecteur;

                    keepAlive = new System.Timers.Timer();
                    keepAlive.Elapsed += new System.Timers.ElapsedEventHandler(Keepalive_Timer);
                    keepAlive.Interval = 2 * 60 * 1000; // 2 minutes
                    keepAlive.Start();

                    thrPipeOut = new Thread(new ThreadStart(GereMessageSerieSortie));
                    thrPipeOut.IsBackground = true;

                    thrPipeOut.Start();

                }
                return true;
            }
            catch (UnauthorizedAccessException ex)
            {

                if (GereMessageSerieEntreeDebut())
                {
                    infosLecteurQrCode = infosLecteur;
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                CommonServices.Log(ex.Message);
            }
            return false;
        }


        /// <summary>
        /// Stops itself while working, puts the keep-alive in the shared slot and signals every
        /// pipe. An event that fails to set is closed and disposed and its pipe removed. The timer
        /// is restarted at the end.
        /// </summary>
        void Keepalive_Timer(object sender,EventArgs e)
        {
            keepAlive.Stop();
            messageSerieARenvoyer = keepAliveMessage;
            try
            {
                foreach (KeyValuePair<NamedPipeServerStream, infoPipe> info in serverPipes)
                {
                    try
                    {
                        info.Value.signalPipe?.Set();
                    }
                    catch
                    {
                        AutoResetEvent auto = info.Value.signalPipe;
                        try
                        {
                            auto.Close();
                        }
                        catch
                        {

                        }
                        try
                        {
                            auto.Dispose();
                        }
                        catch
                        {
                            
                        }
                        serverPipes.Remove(info.Key);
                    }
                }
            }
            catch
            {

            }

            keepAlive.Start();
        }

        /// <summary>
        /// Enumerates every Win32_SerialPort and stops at the first one HandleManagementObject
        /// binds; when none is a reader, the port is left unchanged.
        /// </summary>
        private void EcouterLecteurQrCode_Interne(ref SerialPort port, SerialDataReceivedEventHandler callBack)
        {
            ManagementObjectSearcher serialPortSearcher = new ManagementObjectSearcher("SELECT * FROM Win32_SerialPort");
            ManagementObjectCollection comPorts = serialPortSearcher.Get();
            try
            {
                foreach (ManagementObject comPort in comPorts)
                {
                    if (HandleManagementObject(ref port, comPort, callBack))
                    {
                        return;
                    }
                }
            }
            catch (Exception e)
            {
                CommonServices.Log(e.Message);
            }
        }
    }
}
