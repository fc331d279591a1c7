using DMPLibrary.ServicesDMP;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;
using System.Xml.Serialization;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Service SOAP de base
    /// </summary>
    public class SoapServiceBase
    {
        /// <summary>
        /// Debug, release and partner-test service roots. Only DMP_Domain is read by the services,
        /// and it is read at construction time.
        /// </summary>
        public static string DMP_Domain_Debug = "https://lps.de2.dmp.gouv.fr/si-dmp-server/v2/services";
        public static string DMP_Domain_Debug_Auth_PSC = "https://auth-lps.dev1.dmp.gouv.fr/api-lps/oauth/token";
        public static string DMP_Domain_Debug_PSC = "https://api-lps.dev1.dmp.gouv.fr/si-dmp-server/v2/services";


        public static string DMP_Domain_Release= "https://lps2.dmp.gouv.fr/si-dmp-server/v2/services";
        public static string DMP_Domain_Release_Auth_PSC = "https://auth-lps.dmp.gouv.fr/api";
        public static string DMP_Domain_Release_PSC = "https://api-lps.dmp.gouv.fr/si-dmp-server/v2/services";

        /// <summary>
        /// [DMP] adresse of the program's ini, the release root by default. Because this is a
        /// mutable static, changing it affects only services constructed afterwards.
        /// </summary>
        public static string DMP_Domain = structures_publiques_generales.parametre("DMP", "adresse", DMP_Domain_Release);
        /// <summary>
        /// The requests, replies, headers and documents of the DMP's services, the patient's data,
        /// are written to the working folder only when [DMP] tracexmlrq=1 of the program's ini asks
        /// for these traces.
        /// </summary>
        public static bool traces { get { return structures_publiques_generales.parametre("DMP", "tracexmlrq", "0") == "1"; } }


        public static string DMP_Domain_Test_PartageEntreEditeurs = "https://dev1.lps2.dmp.gouv.fr/si-dmp-server/v2/services";
        public static string DMP_Domain_Debug_IxraNix = "https://lps.de2.dmp.gouv.fr/si-dmp-server/v2/services";

        public string urlService = "";
        public System.Security.Cryptography.X509Certificates.X509Certificate _clientCertificate;
        /// <summary>
        /// The endpoint's header inspector, added before its first call and reused by the next
        /// ones: the endpoint holds one behavior of a type, and applies none added after it opens.
        /// </summary>
        protected static ContextMessageInspector inspecteurEntetes(System.ServiceModel.Description.ServiceEndpoint endpoint)
        {
            ContextMessageInspector inspecteur = endpoint.Behaviors.Find<ContextMessageInspector>();
            if (inspecteur == null)
            {
                inspecteur = new ContextMessageInspector();
                endpoint.EndpointBehaviors.Add(inspecteur);
            }
            return inspecteur;
        }

        /// <summary>
        /// One document per thread, shared by every service instance on that thread. Each header
        /// build replaces it, so build and export a header on the same thread.
        /// </summary>
        [ThreadStatic]
        public static XmlDocument soapHeader;


        /// <summary>
        /// Succeeds only if the chain built from primaryCertificate is exactly the leaf followed,
        /// in order, by the extra-store certificates. For example, with two extra certificates the
        /// chain must have three elements, and elements 1 and 2 must match extra-store entries 0
        /// and 1 by thumbprint.
        /// </summary>
        static bool VerifyCertificate(
            byte[] primaryCertificate,
            IEnumerable<X509Certificate2> additionalCertificates)
        {
            var chain = new X509Chain();
            
            foreach (var cert in additionalCertificates)
            {
                chain.ChainPolicy.ExtraStore.Add(cert);
            }

            // Revocation is not consulted and wrong key usage is ignored, so only the chain's
            // shape and thumbprints decide the result.
            chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck;
            chain.ChainPolicy.VerificationFlags = X509VerificationFlags.IgnoreWrongUsage;

            // Do the preliminary validation.
            var primaryCert = new X509Certificate2(primaryCertificate);
            if (!chain.Build(primaryCert))
            {
                return false;
            }

            // This piece makes sure it actually matches your known root.
           if (chain.ChainElements.Count !=
                chain.ChainPolicy.ExtraStore.Count + 1)
            {
                return false;
            }

            // This piece makes sure that all the thumbprints are a match.
            for (int i = 1; i < chain.ChainElements.Count; i++)
            {
                if (chain.ChainElements[i].Certificate.Thumbprint
                    != chain.ChainPolicy.ExtraStore[i - 1].Thumbprint)
                {
                    return false;
                }
            }

            // Finally, if all of those pass, then we have a valid chain back to the known root.
            return true;
        }

        /// <summary>
        /// Checks the server against the two CommonServices authority certificates, which are
        /// expected in that order as intermediate and then root. Of the SslPolicyErrors flags,
        /// only a name mismatch is consulted.
        /// </summary>
        public static bool ValidateServerCertificate(
       object sender,
       X509Certificate certificate,
       X509Chain chain,
       System.Net.Security.SslPolicyErrors sslPolicyErrors)
        {
            if ((sslPolicyErrors & SslPolicyErrors.RemoteCertificateNameMismatch) != 0)
            {
                return false;
            }
            List<X509Certificate2> certificateChain = new List<X509Certificate2>();
            certificateChain.Add(CommonServices.certificatACElementaire);
            certificateChain.Add(CommonServices.certificatACElementaireOrganisation);
            return VerifyCertificate(certificate.GetRawCertData(), certificateChain);
        }

        /// <summary>
        /// Méthode permettant d'initialiser un service
        /// </summary>
        /// <typeparam name="T">Interface du service</typeparam>
        /// <param name="clientCertificate">Certificat</param>
        /// <param name="service">Service</param>
        /// <param name="urlSubPath">Le sous-url du service (exemple "patients")</param>
        public void initialiserService<T>(System.Security.Cryptography.X509Certificates.X509Certificate2 clientCertificate, AdvancedSoapHttpClientProtocol2<T> service, String urlSubPath) where T: class
        {
            _clientCertificate = clientCertificate;
            // urlService must be set before creerHeaderXML runs, because it becomes the
            // WS-Addressing To value.
            urlService = DMP_Domain + "/" + urlSubPath;

            // A non-empty OAuth header takes priority, and in that case no client certificate is
            // attached. Certificate authentication applies only when the header is empty.
            if (CommonServices.oAuthHeader.Length > 0)
            {
                service.oAuthHeader = CommonServices.oAuthHeader;
                
            }
            else
            {
                //On mettra le certificat en mode TLS si on est en https
                if (clientCertificate != null && urlService.StartsWith("https"))
                {
                    service.ClientCredentials.ClientCertificate.Certificate = clientCertificate;
                }
            }
        }

        /// <summary>
        /// Creation d'un header XML basé
        /// </summary>
        /// <returns>Header XML</returns>
        public static string soapHeaderBase() {
            // This is a template. creerHeaderXML replaces the MessageID with a new GUID and fills
            // in To and Action, so the literal values here are overwritten on every call.
            return "<Header><MessageID xmlns=\"http://www.w3.org/2005/08/addressing\">urn:uuid:5917f307-f374-4fae-b57d-f0e3303b0c0e</MessageID><To xmlns=\"http://www.w3.org/2005/08/addressing\" /><ReplyTo xmlns=\"http://www.w3.org/2005/08/addressing\"><Address>http://www.w3.org/2005/08/addressing/anonymous</Address></ReplyTo><FaultTo xmlns=\"http://www.w3.org/2005/08/addressing\"><Address>http://www.w3.org/2005/08/addressing/anonymous</Address></FaultTo><Action xmlns=\"http://www.w3.org/2005/08/addressing\"></Action></Header>";
        }
        public static string soapHeaderBaseSimple()
        {
            return "<Header></Header>";
        }

        /// <summary>
        /// Obetnir un header VIHF à partir d'un document XML
        /// </summary>
        /// <param name="soapHeader">Document XML</param>
        /// <returns></returns>
        public static VihfSoapHeader[] getNewHeaderFromXMLDocument(XmlDocument soapHeader)
        {
            XmlNodeList nodeSoapP = soapHeader.DocumentElement.ChildNodes;
            // Creates one VihfSoapHeader for each direct child of the root. Each child is cast to
            // XmlElement, so a text or comment child would throw.
            VihfSoapHeader[] headerNew = new VihfSoapHeader[nodeSoapP.Count];
            int indiceRepNew = 0;
            foreach (XmlNode node in nodeSoapP)
            {
                headerNew[indiceRepNew] = new VihfSoapHeader((XmlElement)node);
                indiceRepNew++;
            }
            return headerNew;
        }

        /// <summary>
        /// Créer un document XML d'un header VIHF
        /// </summary>
        /// <param name="action">Nom de l'action</param>
        /// <param name="vihfElement">Header VIHF</param>
        /// <returns></returns>
        public XmlDocument creerHeaderXML(String action, System.Xml.XmlElement vihfElement) {
            //Header
            soapHeader = new XmlDocument();

            soapHeader.LoadXml(soapHeaderBase());

            // GetElementsByTagName matches by qualified name. The addressing elements have no
            // prefix, so "To" and "Action" find them.
            soapHeader.GetElementsByTagName("To").Item(0).InnerText = urlService;

            soapHeader.GetElementsByTagName("Action").Item(0).InnerText = action;

            if (action == "urn:si-dmp-patients:PatientSpecificEndPoint:createPatientAccess")
            {//  si urn:si-dmp-patients:PatientSpecificEndPoint:createPatientAccess Action doit posséder l'attribut s:mustUnderstand à "true"
                // The attribute is created without a namespace, so it is written as a plain
                // mustUnderstand attribute, not as a SOAP-envelope-qualified one.
                XmlAttribute attribute = soapHeader.CreateAttribute("mustUnderstand");
                attribute.Value = "true";
                soapHeader.GetElementsByTagName("Action").Item(0).Attributes.Append(attribute);
            }
            if (action == "urn:ihe:iti:2007:RegistryStoredQuery") //si Action urn:ihe:iti:2007:RegistryStoredQuery
            {
                XmlAttribute attribute = soapHeader.CreateAttribute("mustUnderstand");
                attribute.Value = "true";
                soapHeader.GetElementsByTagName("Action").Item(0).Attributes.Append(attribute);

                XmlAttribute attribute2 = soapHeader.CreateAttribute("mustUnderstand");
                attribute2.Value = "true";
                soapHeader.GetElementsByTagName("ReplyTo").Item(0).Attributes.Append(attribute2);
            }

            // A fresh GUID per message keeps each MessageID unique. Reusing the template's literal
            // value would give every request the same ID.
            soapHeader.GetElementsByTagName("MessageID").Item(0).InnerText = Guid.NewGuid().ToString();

            System.Xml.XmlNode vihfNode = soapHeader.CreateElement("wsse", "Security",
        "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd");
            try
            {
                // If vihfElement is null or cannot be imported, the Security element is still
                // added, but it is empty.
                vihfNode.AppendChild(soapHeader.ImportNode(vihfElement, true));
            }
            catch (Exception ex)
            {
            }
            soapHeader.FirstChild.AppendChild(vihfNode);
            // When traced, this file is overwritten by every header build, in the current directory.
            if (traces)
                soapHeader.Save("header.xml");

            return soapHeader;
        }

        /// <summary>
        /// Obtenir un header VIHF
        /// </summary>
        /// <param name="action">Nom de l'action</param>
        /// <param name="vihfElement">Hraeder VIHF</param>
        /// <returns></returns>
        public VihfSoapHeader createNewHeader(String action, System.Xml.XmlElement vihfElement)
        {
            return new VihfSoapHeader(creerHeaderXML(action, vihfElement));
        }

        /// <summary>
        /// Obetnir un header VIHF
        /// </summary>
        /// <param name="action">Nom de l'action</param>
        /// <param name="vihfElement">Hraeder VIHF</param>
        /// <returns></returns>
        public VihfSoapHeader[] createNewArrayHeader(String action, System.Xml.XmlElement vihfElement)
        {
            return getNewHeaderFromXMLDocument(creerHeaderXML(action, vihfElement));
        }

        /// <summary>
        /// Créer un document XML d'un header VIHF
        /// </summary>
        /// <param name="vihfElement">Header VIHF</param>
        /// <returns>Document XML</returns>
        public static XmlDocument creerHeaderSimpleXML(System.Xml.XmlElement vihfElement)
        {
            //Header
            soapHeader = new XmlDocument();
            
            soapHeader.LoadXml(soapHeaderBaseSimple());

            System.Xml.XmlNode vihfNode = soapHeader.CreateElement("wsse", "Security",
        "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd");
            try
            {
                vihfNode.AppendChild(soapHeader.ImportNode(vihfElement, true));
            }
            catch (Exception ex)
            {

            }
            soapHeader.FirstChild.AppendChild(vihfNode);
            if (traces)
                soapHeader.Save("header.xml");

            return soapHeader;
        }

        /// <summary>
        /// Obetnir un header VIHF
        /// </summary>
        /// <param name="vihfElt">Header VIHF</param>
        /// <returns>Document XML</returns>
        public static VihfSoapHeader[] createHeaderSimpleNew(System.Xml.XmlElement vihfElt)
        {
            return getNewHeaderFromXMLDocument(creerHeaderSimpleXML(vihfElt));
        }


        /// <summary>
        /// Exporter un document XML d'un header VIHF
        /// </summary>
        /// <param name="nomLog">Nom du document</param>
        /// <param name="request">Request</param>
        /// <param name="typeRequest">TypeRequest</param>
        public void exporterVersLog(String nomLog, Object request, Type typeRequest) {
            if (!traces)
                return;
            XmlWriterSettings writerSettings = new XmlWriterSettings();
            // No indentation and no XML declaration, so the body can be pasted inside the Envelope
            // written below.
            writerSettings.Indent = false;
            writerSettings.OmitXmlDeclaration = true;
            writerSettings.ConformanceLevel = ConformanceLevel.Auto;

            XmlSerializer serializer2 = new XmlSerializer(typeRequest);
            XmlWriter writer2 = XmlWriter.Create(new StringWriter(), writerSettings);
            soapHeader.WriteTo(writer2);

            // InnerXml of the document is the Header element itself, so the export shows the most
            // recently built header, which may belong to another call.
            string requestBodySoap = soapHeader.InnerXml;

            StringWriter stringWriter = new StringWriter();
            using (XmlWriter writer = XmlWriter.Create(stringWriter, writerSettings))
            {
                serializer2.Serialize(writer, request);
            }
            string requestMessage = stringWriter.ToString();
            FileStream fileStream = new FileStream(
        nomLog,
        System.IO.FileMode.Create);

            using (StreamWriter updateLog = new StreamWriter(fileStream))
            {
                // The envelope is assembled as text in SOAP 1.2 namespace order, Header then Body,
                // to mirror what goes on the wire. It is a log copy, not the message actually
                // sent.
                updateLog.Write("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                updateLog.Write("<Envelope xmlns=\"http://www.w3.org/2003/05/soap-envelope\">");
                updateLog.Write(requestBodySoap);
                updateLog.Write("<Body>");
                updateLog.Write(requestMessage);
                updateLog.Write("</Body>");
                updateLog.Write("</Envelope>");
            }

            fileStream.Close();
        }
    }
}
