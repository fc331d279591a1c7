/*
 * Client for the "patients" endpoint, which adds a patient and fetches demographic data through
 * GDP_ServiceClient. Each method builds a VIHF header for its HL7 interaction and stores it, with
 * any OAuth header, on the endpoint's shared inspector. It then calls the client's bare-message
 * overload, which unwraps ResponseData. Only getInfosDMP writes traces, and its exporterVersLog
 * call relies on the thread-static header built at the start of that same method.
 */
using DMPLibrary.SoapService;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Service des recherches patients
    /// </summary>
    class PatientSoapService : SoapServiceBase
    {
        /// <summary>
        /// Typed as the class rather than the interface, so the public overloads that take bare
        /// messages are the ones called.
        /// </summary>
        private GDP_ServiceClient service;

        /// <summary>
        /// Constructeur de la classe de service 
        /// </summary>
        /// <param name="clientCertificate">Certificat</param>
        public PatientSoapService(X509Certificate2 clientCertificate)
        {
            var binding1 = new WSHttpBinding(SecurityMode.Transport);
            var endpoint = new EndpointAddress(DMP_Domain + "/patients");
            
            binding1.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // No MaxReceivedMessageSize is set, so WCF's default reply limit applies.
            service = new GDP_ServiceClient(binding1, endpoint);
            
            initialiserService<IGDP_Service>(clientCertificate, service, "patients");
        }

        /// <summary>
        /// Méthode d'appel du service de création d'un patient
        /// </summary>
        /// <param name="hl7creationMessage">Message</param>
        /// <param name="vihfElt">Header VIHF</param>
        /// <returns></returns>
        public PRPA_IN201311UV02_ResponseType addPatient(PRPA_IN201311UV02 hl7creationMessage, System.Xml.XmlElement vihfElt)
        {
            // The Action names the request interaction; the reply comes back as a different HL7
            // type.
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:hl7-org:v3:PRPA_IN201311UV02", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;
            // Exceptions from the service propagate to the caller; they are not folded into the
            // response as the registry client does.
            return service.PatientAdd(hl7creationMessage);
        }

        /// <summary>
        /// Méthode d'appel du service de récupération de l'INS de patient
        /// </summary>
        /// <param name="hl7creationMessage">Message</param>
        /// <param name="vihfElt">Header VIHF</param>
        /// <returns></returns>
        public PRPA_IN201308UV02 getInfosDMP(PRPA_IN201307UV02 hl7creationMessage, System.Xml.XmlElement vihfElt)
        {
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:hl7-org:v3:PRPA_IN201307UV02", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;
            // The serializer is created even when tracing is off; it is used only inside the
            // traced branch.
            var mySerializer = new System.Xml.Serialization.XmlSerializer(typeof(PRPA_IN201307UV02));
            if (traces)
            {
                using (var writer = new System.IO.StreamWriter("requestGetInfos.xml"))
                {
                    mySerializer.Serialize(writer, hl7creationMessage);
                }
            }
            exporterVersLog("requestGetInfosTotal.xml", hl7creationMessage, typeof(PRPA_IN201307UV02));
            // Only the request is traced; the reply is returned without being written out.
            return service.PatientGetDemographics(hl7creationMessage);
        }
    }
}
