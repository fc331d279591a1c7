using DMPLibrary.SoapService;
using DMPLibrary.DocumentRegistry_Service2;
using DMPLibrary.Tools.ihe.exchangeServices;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml.Serialization;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Service de l'alimentation d'un document dans le DMP d'un patient
    /// </summary>
    class AlimentationSoapService : SoapServiceBase
    {
        private DocumentRepositoryServiceClient service;
        /// <summary>
        /// ProvideAndRegisterDocumentSetb sends these headers as they are, so the caller must
        /// assign them before calling it.
        /// </summary>
        public VihfSoapHeader[] headerNew;

        /// <summary>
        /// Constructeur de la classe de service 
        /// </summary>
        /// <param name="clientCertificate">Certificat</param>
        /// <param name="estMedecin">Vrai pour le dépôt médecin, faux pour le dépôt CPE</param>
        public AlimentationSoapService(X509Certificate2 clientCertificate, bool estMedecin) {
            var binding1 = new WSHttpBinding(SecurityMode.Transport);
            binding1.MaxReceivedMessageSize = 50000000;
            binding1.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // MTOM encoding carries document content as binary attachments instead of inline
            // base64.
            binding1.MessageEncoding = WSMessageEncoding.Mtom;

            // The doctor and CPE deposits use separate endpoints. The sub-path passed to
            // initialiserService must match the endpoint, because it becomes the To address in the
            // headers.
            if (estMedecin)
            {
                var endpoint = new EndpointAddress(DMP_Domain + "/repository");
                service = new DocumentRepositoryServiceClient(binding1, endpoint);
                initialiserService<IDocumentRepositoryService>(clientCertificate, service, "repository");
            }
            else
            {
                var endpointCPE = new EndpointAddress(DMP_Domain + "/repositoryCPE");
                service = new DocumentRepositoryServiceClient(binding1, endpointCPE);
                initialiserService<IDocumentRepositoryService>(clientCertificate, service, "repositoryCPE");
            }
        }

        /// <summary>
        /// This method builds no headers of its own. It depends on headerNew and, when traced, on
        /// the static soapHeader that exporterVersLog reads, so both must be set first.
        /// </summary>
        public RegistryResponseType ProvideAndRegisterDocumentSetb(ProvideAndRegisterDocumentSetRequestType request)
        {
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            if (traces)
            {
                var mySerializer = new XmlSerializer(typeof(ProvideAndRegisterDocumentSetRequestType));
                using (var writer = new StreamWriter("requestAlimentation.xml"))
                {
                    mySerializer.Serialize(writer, request);
                }
            }

            exporterVersLog("requestAlimentationTotal.xml", request, typeof(ProvideAndRegisterDocumentSetRequestType));

            // Unlike the registry calls, this call does not catch exceptions, so service faults
            // reach the caller.
            return service.ProvideAndRegisterDocumentSetb(request);
        }


        /// <summary>
        /// Méthode d'appel du service de récupération de documents dans le DMP d'un patient
        /// </summary>
        /// <param name="request">Message</param>
        /// <returns></returns>
        public RetrieveDocumentSetResponseType RetrieveDocumentSet(DocumentRequest[] request) {
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            // The VIHF element comes from the static BaseService.vihfElement, not from a
            // parameter, so it must be initialised before this call.
            forgeHeader._headers = createNewArrayHeader("urn:ihe:iti:2007:RetrieveDocumentSet", DMPLibrary.ServicesDMP.BaseService.vihfElement);
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            if (traces)
            {
                var mySerializer = new XmlSerializer(typeof(DocumentRequest));
                using (var writer = new StreamWriter("requestRetrieveDocumentSet.xml"))
                {
                    // Only the first request is logged. An empty array throws an
                    // IndexOutOfRangeException here, before anything is sent.
                    mySerializer.Serialize(writer, request[0]);
                }
            }
            exporterVersLog("requestRetrieveDocumentSetTotal.xml", request[0], typeof(DocumentRequest));
           
            // The whole array is sent, even though only its first element was logged.
            var result =  service.RetrieveDocumentSet(request);

            if (traces)
            {
                var mySerializer2 = new XmlSerializer(typeof(RetrieveDocumentSetResponseType));
                using (var writer = new StreamWriter("responseRetrieveDocumentSet.xml"))
                {
                    mySerializer2.Serialize(writer, result);
                }
            }
            return result;
        }
        /// <summary>
        /// Document request array
        /// </summary>
        [XmlRoot("RetrieveDocumentSetRequestTypeDocumentRequest_Array")]
        public class RetrieveDocumentSetRequestTypeDocumentRequestArray {
            /// <summary>
            /// Document request
            /// </summary>
            [XmlElement("object")]
            public DocumentRequest[] Items { get; set; }
        }
    }
}
