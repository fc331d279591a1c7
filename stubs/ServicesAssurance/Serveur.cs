// Stand-in for the insurer's online services, servers that can't be had here: the teleservices of the health
// insurance (HR reimbursement history, ADRi rights, INSi identity, IMTi and DMTi attending doctor) and the Vitale
// card application's services (ApCV authentication and invoice signature). A small SOAP 1.2 server over HTTP
// that reads each request with the message contracts of 002's own clients, answers from its data file
// (donnees.xml: identities, rights, attending doctors, care reimbursed) what the request asks, and refuses a
// request whose assertion is not signed by a CPS card whose certificate the data file names.
// Command line: ServicesAssurance.exe [address to listen on, http://127.0.0.1:8095/] [data file, donnees.xml
// beside the program]. Every path of that address answers every operation (lps, wssoap/apcv/...).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.Threading;
using System.Xml;
using System.Xml.Linq;

namespace ServicesAssurance
{
    /// <summary>A refusal of the service, sent back as a SOAP fault whose sub-code is code.</summary>
    public class Refus : Exception
    {
        public readonly string Code;
        public Refus(string code, string raison) : base(raison) { Code = code; }
    }

    public static class Serveur
    {
        const string wsse = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd";
        const string saml = "urn:oasis:names:tc:SAML:2.0:assertion";

        static void Main(string[] args)
        {
            string adresse = args.Length > 0 ? args[0] : "http://127.0.0.1:8095/";
            string donnees = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "donnees.xml");
            Demarrer(adresse, donnees);
            Console.WriteLine("Services de l'assurance maladie sur " + adresse + " (données : " + donnees + ")");
            Thread.Sleep(Timeout.Infinite);
        }

        /// <summary>Listens on adresse (ends with /) and answers from the data file until the listener stops.</summary>
        public static HttpListener Demarrer(string adresse, string fichierDonnees)
        {
            var services = new Services(XDocument.Load(fichierDonnees), Path.GetDirectoryName(Path.GetFullPath(fichierDonnees)));
            var ecoute = new HttpListener();
            ecoute.Prefixes.Add(adresse);
            ecoute.Start();
            var fil = new Thread(() =>
            {
                while (ecoute.IsListening)
                {
                    HttpListenerContext contexte;
                    try { contexte = ecoute.GetContext(); }
                    catch (Exception) { return; }
                    Repondre(services, contexte);
                }
            });
            fil.IsBackground = true;
            fil.Start();
            return ecoute;
        }

        static void Repondre(Services services, HttpListenerContext contexte)
        {
            string texte;
            using (var lecteur = new StreamReader(contexte.Request.InputStream))
                texte = lecteur.ReadToEnd();
            Message reponse;
            try
            {
                var requete = new XmlDocument { PreserveWhitespace = true };
                requete.LoadXml(texte);
                string cps = SignataireCps(requete, services.CertificatsCps);
                if (cps == null)
                    throw new Refus("ERR_ASSERTION", "Requête refusée : son assertion n'est pas signée par une carte CPS");
                XmlElement corps = requete.GetElementsByTagName("Body", requete.DocumentElement.NamespaceURI).OfType<XmlElement>().First();
                XmlElement element = corps.ChildNodes.OfType<XmlElement>().First();
                Type type = services.Operations.Keys.FirstOrDefault(t => ElementDuCorps(t) == element.LocalName);
                if (type == null)
                    throw new Refus("ERR_OPERATION", "Opération inconnue : " + element.LocalName);
                var message = Message.CreateMessage(XmlReader.Create(new StringReader(texte)), int.MaxValue, MessageVersion.Soap12);
                object demande = TypedMessageConverter.Create(type, "", new XmlSerializerFormatAttribute()).FromMessage(message);
                object resultat = services.Operations[type](demande, cps);
                reponse = TypedMessageConverter.Create(resultat.GetType(), "*", new XmlSerializerFormatAttribute()).ToMessage(resultat, MessageVersion.Soap12);
            }
            catch (Refus refus)
            {
                reponse = Faute(refus.Code, refus.Message);
            }
            catch (Exception ex)
            {
                reponse = Faute("ERR_REQUETE", "Requête illisible : " + ex.Message);
            }
            if (reponse.IsFault) contexte.Response.StatusCode = 500;
            contexte.Response.ContentType = "application/soap+xml; charset=utf-8";
            using (var ecrivain = XmlWriter.Create(contexte.Response.OutputStream, new XmlWriterSettings { Encoding = new System.Text.UTF8Encoding(false) }))
                reponse.WriteMessage(ecrivain);
            contexte.Response.Close();
        }

        static Message Faute(string code, string raison)
        {
            var faute = MessageFault.CreateFault(FaultCode.CreateSenderFaultCode(code, "urn:siram"), new FaultReason(raison));
            return Message.CreateMessage(MessageVersion.Soap12, faute, "*");
        }

        /// <summary>The name of the body element of a request message contract.</summary>
        static string ElementDuCorps(Type contrat)
        {
            foreach (FieldInfo champ in contrat.GetFields())
            {
                var membre = champ.GetCustomAttribute<MessageBodyMemberAttribute>();
                if (membre != null) return membre.Name ?? champ.Name;
            }
            return null;
        }

        /// <summary>
        /// The subject of the CPS card that signed an assertion of the request's security header: the
        /// signature holds over the assertion and was made by the key of one of the CPS certificates known;
        /// null if none is.
        /// </summary>
        static string SignataireCps(XmlDocument requete, List<X509Certificate2> cps)
        {
            foreach (XmlElement securite in requete.GetElementsByTagName("Security", wsse))
                foreach (XmlElement assertion in securite.GetElementsByTagName("Assertion", saml))
                {
                    XmlElement signature = assertion["Signature", SignedXml.XmlDsigNamespaceUrl];
                    if (signature == null) continue;
                    var signe = new SignedXml(assertion);
                    signe.LoadXml(signature);
                    foreach (X509Certificate2 certificat in cps)
                        if (signe.CheckSignature(certificat, true))
                            return certificat.Subject;
                }
            return null;
        }
    }
}
