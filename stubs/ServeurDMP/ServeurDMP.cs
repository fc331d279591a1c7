// Stand-in for the DMP (the national shared medical record), which can't be had here, and for Pro Santé
// Connect's sign-in relay: an HTTPS server (TLS with its own certificate) answering the SOAP 1.2 calls that
// 003's DMP services send (WS-Addressing headers, MTOM for the repository) from the patients,
// authorisations and documents it has received, kept in its data folder (Dmp.cs). A request whose VIHF
// assertion is not signed by a CPS card (a certificate of the card authorities it is given) is refused.
// Pro Santé Connect, a sign-in service, is a plain stand-in (ProSanteConnect.cs).
//
// Settings (appSettings of ServeurDMP.exe.config, paths from the current folder): port, certificat and
// motDePasse (the server's PKCS#12 certificate), autorites (a folder or file of the CPS card authorities'
// certificates, PEM), donnees (the data folder; patients.xml beside the program gives its first patients).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Linq;

namespace ServeurDMP
{
    /// <summary>A request refused with a SOAP fault: its code (a DMP error code) and its reason.</summary>
    public class FauteSoap : Exception
    {
        public readonly string Code;
        public FauteSoap(string code, string raison) : base(raison) { Code = code; }
    }

    /// <summary>A SOAP request: its action, its body and who sends it (the assertion's subject).</summary>
    public class RequeteSoap
    {
        public string Action;
        public string MessageId;
        public XElement Corps;
        /// <summary>The professional's national identifier (the assertion's NameID).</summary>
        public string Professionnel;
        /// <summary>The assertion's attributes (name, first value).</summary>
        public Dictionary<string, string> Attributs = new Dictionary<string, string>();
        /// <summary>The MTOM parts, by Content-ID.</summary>
        public Dictionary<string, byte[]> Parties = new Dictionary<string, byte[]>();
    }

    public class Serveur
    {
        public static readonly XNamespace Soap = "http://www.w3.org/2003/05/soap-envelope";
        public static readonly XNamespace Wsa = "http://www.w3.org/2005/08/addressing";
        const string Saml = "urn:oasis:names:tc:SAML:2.0:assertion";
        const string Chemin = "/si-dmp-server/v2/services/";

        readonly X509Certificate2 certificat;
        readonly List<X509Certificate2> autorites = new List<X509Certificate2>();
        TcpListener ecoute;
        public readonly Dmp Dmp;
        public readonly ProSanteConnect Psc;
        public int Port;

        public Serveur(string certificat, string motDePasse, string autorites, string donnees)
        {
            this.certificat = new X509Certificate2(certificat, motDePasse);
            IEnumerable<string> fichiers = Directory.Exists(autorites) ? Directory.GetFiles(autorites) : new[] { autorites };
            foreach (string f in fichiers)
                if (File.ReadAllText(f).Contains("BEGIN CERTIFICATE"))
                    this.autorites.Add(new X509Certificate2(f));
            string initial = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "patients.xml");
            Dmp = new Dmp(donnees, initial);
            Psc = new ProSanteConnect();
        }

        public static void Main(string[] args)
        {
            var s = ConfigurationManager.AppSettings;
            Serveur serveur = new Serveur(s["certificat"], s["motDePasse"], s["autorites"], s["donnees"]);
            serveur.Demarrer(int.Parse(s["port"]));
            Console.WriteLine("DMP : https://127.0.0.1:" + serveur.Port + Chemin + "  Pro Santé Connect : https://127.0.0.1:" + serveur.Port + "/PSCPython");
            Thread.Sleep(Timeout.Infinite);
        }

        /// <summary>Listens on this machine's port (0: a free one) and gives the port.</summary>
        public int Demarrer(int port)
        {
            // Listens only on the loopback address, so only programs on this machine can reach it.
            // The real DMP is a remote national service reached over the network.
            ecoute = new TcpListener(IPAddress.Loopback, port);
            ecoute.Start();
            Port = ((IPEndPoint)ecoute.LocalEndpoint).Port;
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        TcpClient client = ecoute.AcceptTcpClient();
                        new Thread(() => Servir(client)) { IsBackground = true }.Start();
                    }
                }
                catch (SocketException) { }
                catch (ObjectDisposedException) { }
            }) { IsBackground = true }.Start();
            return Port;
        }

        public void Arreter()
        {
            ecoute.Stop();
        }

        void Servir(TcpClient client)
        {
            try
            {
                using (client)
                using (SslStream ssl = new SslStream(client.GetStream()))
                {
                    // No client certificate is asked for during the TLS handshake, unlike the real
                    // DMP, which authenticates the calling structure with a certificate in TLS.
                    // Here the signed VIHF assertion checked in LireRequete is the only thing that
                    // identifies the caller.
                    ssl.AuthenticateAsServer(certificat, false, SslProtocols.Tls12, false);
                    while (TraiterUneRequete(ssl)) { }
                }
            }
            catch (IOException) { }
            catch (AuthenticationException) { }
        }

        // ------------------------------------------------------------------------------ HTTP

        static string LireLigne(Stream s)
        {
            List<byte> ligne = new List<byte>();
            int b;
            while ((b = s.ReadByte()) >= 0)
            {
                if (b == '\n') break;
                if (b != '\r') ligne.Add((byte)b);
            }
            if (b < 0 && ligne.Count == 0) return null;
            return Encoding.ASCII.GetString(ligne.ToArray());
        }

        static byte[] Lire(Stream s, int n)
        {
            byte[] octets = new byte[n];
            int lus = 0;
            while (lus < n)
            {
                int r = s.Read(octets, lus, n - lus);
                if (r <= 0) throw new IOException("requête tronquée");
                lus += r;
            }
            return octets;
        }

        bool TraiterUneRequete(Stream s)
        {
            string premiere = LireLigne(s);
            if (string.IsNullOrEmpty(premiere)) return false;
            string[] debut = premiere.Split(' ');
            var entetes = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string l;
            while (!string.IsNullOrEmpty(l = LireLigne(s)))
            {
                int i = l.IndexOf(':');
                if (i > 0) entetes[l.Substring(0, i).Trim()] = l.Substring(i + 1).Trim();
            }
            string v;
            if (entetes.TryGetValue("Expect", out v) && v.ToLowerInvariant() == "100-continue")
                Ecrire(s, Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue\r\n\r\n"));
            byte[] corps;
            if (entetes.TryGetValue("Transfer-Encoding", out v) && v.ToLowerInvariant().Contains("chunked"))
            {
                MemoryStream m = new MemoryStream();
                int taille;
                while ((taille = Convert.ToInt32(LireLigne(s).Split(';')[0].Trim(), 16)) > 0)
                {
                    m.Write(Lire(s, taille), 0, taille);
                    LireLigne(s);
                }
                while (!string.IsNullOrEmpty(LireLigne(s))) { }
                corps = m.ToArray();
            }
            else
                corps = Lire(s, entetes.TryGetValue("Content-Length", out v) ? int.Parse(v) : 0);
            string type;
            entetes.TryGetValue("Content-Type", out type);

            string chemin = debut.Length > 1 ? debut[1] : "/";
            int statut = 200;
            string typeReponse;
            byte[] reponse;
            if (chemin.StartsWith(Chemin))
            {
                string service = chemin.Substring(Chemin.Length).Split('?')[0];
                bool mtom = type != null && type.StartsWith("multipart/related");
                string enveloppe;
                try
                {
                    RequeteSoap requete = LireRequete(corps, type);
                    enveloppe = Enveloppe(requete.Action + "Response", requete.MessageId, Dmp.Traiter(service, requete));
                }
                catch (Exception e)
                {
                    FauteSoap f = e as FauteSoap ?? new FauteSoap("DMPInternalError", e.Message);
                    if (!(e is FauteSoap)) Console.Error.WriteLine(e);
                    statut = 500;
                    enveloppe = Enveloppe("http://www.w3.org/2005/08/addressing/soap/fault", null,
                        new XElement(Soap + "Fault",
                            new XElement(Soap + "Code", new XElement(Soap + "Value", "s:Sender"), new XElement(Soap + "Subcode", new XElement(Soap + "Value", f.Code))),
                            new XElement(Soap + "Reason", new XElement(Soap + "Text", new XAttribute(XNamespace.Xml + "lang", "fr"), f.Message))));
                }
                if (mtom)
                {
                    // MTOM answers MTOM: one part, the envelope (its binary content stays inline).
                    string limite = "uuid:" + Guid.NewGuid().ToString("N");
                    typeReponse = "multipart/related; type=\"application/xop+xml\"; start=\"<racine@dmp>\"; start-info=\"application/soap+xml\"; boundary=\"" + limite + "\"";
                    reponse = Encoding.UTF8.GetBytes("--" + limite + "\r\nContent-ID: <racine@dmp>\r\nContent-Transfer-Encoding: 8bit\r\n" +
                        "Content-Type: application/xop+xml;charset=utf-8;type=\"application/soap+xml\"\r\n\r\n" + enveloppe + "\r\n--" + limite + "--\r\n");
                }
                else
                {
                    typeReponse = "application/soap+xml; charset=utf-8";
                    reponse = Encoding.UTF8.GetBytes(enveloppe);
                }
            }
            else
            {
                string texte;
                statut = Psc.Traiter(debut[0], chemin, Encoding.UTF8.GetString(corps), out texte, out typeReponse);
                reponse = Encoding.UTF8.GetBytes(texte);
            }
            string ligneStatut = statut == 200 ? "200 OK" : statut == 302 ? "302 Found" : statut == 404 ? "404 Not Found" : "500 Internal Server Error";
            Ecrire(s, Encoding.ASCII.GetBytes("HTTP/1.1 " + ligneStatut + "\r\nContent-Type: " + typeReponse + "\r\nContent-Length: " + reponse.Length + "\r\n\r\n"));
            Ecrire(s, reponse);
            return true;
        }

        static void Ecrire(Stream s, byte[] octets)
        {
            s.Write(octets, 0, octets.Length);
            s.Flush();
        }

        static string Enveloppe(string action, string relatesTo, XElement corps)
        {
            XElement entete = new XElement(Soap + "Header", new XElement(Wsa + "Action", new XAttribute(Soap + "mustUnderstand", "1"), action));
            if (relatesTo != null) entete.Add(new XElement(Wsa + "RelatesTo", relatesTo));
            return new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "s", Soap), new XAttribute(XNamespace.Xmlns + "a", Wsa),
                entete, new XElement(Soap + "Body", corps)).ToString(SaveOptions.DisableFormatting);
        }

        // ------------------------------------------------------------------------------ SOAP

        static int Chercher(byte[] octets, byte[] motif, int depuis)
        {
            for (int i = depuis; i <= octets.Length - motif.Length; i++)
            {
                int j = 0;
                while (j < motif.Length && octets[i + j] == motif[j]) j++;
                if (j == motif.Length) return i;
            }
            return -1;
        }

        static string Parametre(string type, string nom)
        {
            foreach (string p in type.Split(';'))
            {
                string[] kv = p.Trim().Split(new[] { '=' }, 2);
                if (kv.Length == 2 && kv[0].Trim().Equals(nom, StringComparison.OrdinalIgnoreCase))
                    return kv[1].Trim().Trim('"');
            }
            return null;
        }

        /// <summary>
        /// Reads the envelope (the root part of an MTOM message, its xop:Include replaced by the parts
        /// they name), checks the VIHF assertion of its wsse:Security header and gives the request.
        /// </summary>
        RequeteSoap LireRequete(byte[] corps, string type)
        {
            RequeteSoap requete = new RequeteSoap();
            byte[] racine = corps;
            if (type != null && type.StartsWith("multipart/related"))
            {
                if (Parametre(type, "boundary") == null)
                {
                    // Mono's client puts the MIME headers (and the boundary) at the top of the body.
                    int finEntetes = Chercher(corps, Encoding.ASCII.GetBytes("\r\n\r\n"), 0);
                    type = Encoding.ASCII.GetString(corps, 0, finEntetes).Split('\n')
                        .First(e => e.StartsWith("Content-Type:", StringComparison.OrdinalIgnoreCase)).Substring(13).Trim();
                }
                byte[] limite = Encoding.ASCII.GetBytes("--" + Parametre(type, "boundary"));
                string debut = Parametre(type, "start");
                racine = null;
                int i = Chercher(corps, limite, 0);
                while (i >= 0)
                {
                    int suite = i + limite.Length;
                    if (suite + 1 < corps.Length && corps[suite] == '-' && corps[suite + 1] == '-') break;
                    int fin = Chercher(corps, limite, suite);
                    if (fin < 0) break;
                    int sep = Chercher(corps, Encoding.ASCII.GetBytes("\r\n\r\n"), suite);
                    string entetes = Encoding.ASCII.GetString(corps, suite, sep - suite);
                    byte[] contenu = new byte[fin - 2 - (sep + 4)];
                    Array.Copy(corps, sep + 4, contenu, 0, contenu.Length);
                    string id = null;
                    foreach (string e in entetes.Split('\n'))
                        if (e.Trim().StartsWith("Content-ID:", StringComparison.OrdinalIgnoreCase))
                            id = e.Trim().Substring(11).Trim().Trim('<', '>');
                    if (racine == null && (debut == null || debut.Trim('<', '>') == id)) racine = contenu;
                    else if (id != null) requete.Parties[id] = contenu;
                    i = fin;
                }
            }
            XmlDocument doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(Encoding.UTF8.GetString(racine));
            XmlElement assertion = (XmlElement)doc.GetElementsByTagName("Assertion", Saml).Cast<XmlNode>().FirstOrDefault();
            VerifierAssertion(assertion, requete);

            XElement enveloppe = XElement.Parse(doc.OuterXml);
            foreach (XElement inclus in enveloppe.Descendants(XName.Get("Include", "http://www.w3.org/2004/08/xop/include")).ToList())
            {
                byte[] partie;
                string cid = Uri.UnescapeDataString(((string)inclus.Attribute("href") ?? "").Replace("cid:", ""));
                inclus.Parent.Value = requete.Parties.TryGetValue(cid, out partie) ? Convert.ToBase64String(partie) : "";
            }
            XElement entete = enveloppe.Element(Soap + "Header");
            requete.Action = entete == null ? "" : ((string)entete.Element(Wsa + "Action") ?? "").Trim();
            requete.MessageId = entete == null ? null : (string)entete.Element(Wsa + "MessageID");
            requete.Corps = enveloppe.Element(Soap + "Body").Elements().FirstOrDefault();
            return requete;
        }

        /// <summary>
        /// The assertion must be signed (XML signature over the whole assertion) by the certificate it
        /// carries, and that certificate must be a CPS card's: one of the card authorities' or issued by
        /// one of them.
        /// </summary>
        void VerifierAssertion(XmlElement assertion, RequeteSoap requete)
        {
            if (assertion == null)
                throw new FauteSoap("DMPAuthenticationError", "Requête sans assertion d'identification (VIHF)");
            XmlDocument seule = new XmlDocument { PreserveWhitespace = true };
            seule.AppendChild(seule.ImportNode(assertion, true));
            XmlElement signature = (XmlElement)seule.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl).Cast<XmlNode>().FirstOrDefault();
            if (signature == null)
                throw new FauteSoap("DMPAuthenticationError", "Assertion d'identification non signée");
            SignedXml signee = new SignedXml(seule);
            signee.LoadXml(signature);
            X509Certificate2 carte = signee.KeyInfo.OfType<KeyInfoX509Data>().SelectMany(d => d.Certificates.Cast<X509Certificate2>()).FirstOrDefault();
            if (carte == null || !signee.CheckSignature(carte, true) || !EstUneCarteCPS(carte))
                throw new FauteSoap("DMPAuthenticationError", "Assertion d'identification non signée par une carte CPS");
            XmlNamespaceManager ns = new XmlNamespaceManager(seule.NameTable);
            ns.AddNamespace("saml2", Saml);
            requete.Professionnel = seule.SelectSingleNode("//saml2:Subject/saml2:NameID", ns)?.InnerText;
            foreach (XmlElement a in seule.SelectNodes("//saml2:Attribute", ns))
            {
                XmlNode valeur = a.SelectSingleNode("saml2:AttributeValue", ns);
                requete.Attributs[a.GetAttribute("Name")] = valeur == null ? "" : valeur.InnerText;
            }
        }

        bool EstUneCarteCPS(X509Certificate2 carte)
        {
            if (autorites.Any(a => a.Thumbprint == carte.Thumbprint)) return true;
            X509Chain chaine = new X509Chain();
            chaine.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck;
            chaine.ChainPolicy.VerificationFlags = X509VerificationFlags.AllowUnknownCertificateAuthority;
            chaine.ChainPolicy.ExtraStore.AddRange(autorites.ToArray());
            if (!chaine.Build(carte)) return false;
            X509Certificate2 racine = chaine.ChainElements[chaine.ChainElements.Count - 1].Certificate;
            return chaine.ChainElements.Count > 1 && autorites.Any(a => a.Thumbprint == racine.Thumbprint);
        }
    }
}
