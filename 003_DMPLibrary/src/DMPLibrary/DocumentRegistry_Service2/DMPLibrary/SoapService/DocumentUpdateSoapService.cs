/*
 * Client for the DMP registry endpoint, used to update document sets and to run stored queries
 * over HTTPS. Each call builds a header that carries the VIHF assertion for its action. It hands
 * that header and any OAuth header to the endpoint's shared inspector. When tracing is on, it
 * writes the request and reply to the working folder. Exceptions from the registry call are not
 * rethrown: they come back inside the response's RegistryErrorList, so callers must inspect that
 * list.
 */
using DMPLibrary.SoapService;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;
using System.Xml.Serialization;

namespace DMPLibrary.DocumentRegistry_Service2.DMPLibrary.SoapService
{
    /// <summary>
    /// Service de mise à jour et de récupération des documents du DMP d'un patient
    /// </summary>
    class DocumentUpdateSoapService : SoapServiceBase
    {
        /// <summary>
        /// Built in the constructor and used by both methods. Its Endpoint also holds the header
        /// inspector that every call reuses.
        /// </summary>
        private DocumentRegistryClient service;

        /// <summary>
        /// Constructeur de la classe de service 
        /// </summary>
        /// <param name="clientCertificate">Certificat</param>
        public DocumentUpdateSoapService(System.Security.Cryptography.X509Certificates.X509Certificate2 clientCertificate)
        {
            try
            {
                var binding1 = new WSHttpBinding(SecurityMode.Transport);
                // Raises the reply size limit to 50,000,000 bytes so that large document sets fit;
                // WCF's default is 65,536.
                binding1.MaxReceivedMessageSize = 50000000;
                // The same "registry" sub-path is given to initialiserService, so urlService,
                // which becomes the header's To value, matches this address.
                var endpoint = new EndpointAddress(DMP_Domain + "/registry");

                // initialiserService attaches the certificate only when no shared OAuth header
                // exists.
                binding1.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
                service = new DocumentRegistryClient(binding1, endpoint);
            }
            catch (System.Threading.ThreadAbortException ex)
            {

            }
            catch (Exception ex)
            {
            }
            // Sets urlService and puts either the shared OAuth header or the TLS certificate on
            // the client.
            initialiserService<IDocumentRegistry_Service>(clientCertificate, service, "registry");
        }

        /// <summary>
        /// Méthode d'appel du service de mise à jour d'un document dans le DMP d'un patient
        /// </summary>
        /// <param name="request">Message</param>
        /// <param name="vihfElt"></param>
        /// <returns></returns>
        public RegistryResponseType UpdateDocumentSet(SubmitObjectsRequest request, System.Xml.XmlElement vihfElt)
        {
            // Building the header also replaces the thread's static soapHeader, which
            // exporterVersLog reads below, so this call must come first and on the same thread.
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:ihe:iti:2010:UpdateDocumentSet", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            // The inspector is shared per endpoint, so these headers stay in place until the next
            // call on this service overwrites them.
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            var mySerializer = new XmlSerializer(typeof(SubmitObjectsRequest));
            // When traced, the relative path resolves against the current working directory, and
            // each call overwrites the previous file.
            if (traces)
            {
                using (var writer = new StreamWriter("requestUpdate.xml"))
                {
                    mySerializer.Serialize(writer, request);
                }
            }

            // Writes a full envelope made of the header and the request, but only when tracing is
            // on; otherwise it returns at once.
            exporterVersLog("requestUpdateTotal.xml", request, typeof(SubmitObjectsRequest));

            // Created in advance so that the catch block has an object to fill if the call throws
            // before the assignment.
            RegistryResponseType reponse = new RegistryResponseType();
            try
            {

                // Any exception, whether from this call or from writing the traced reply, goes to
                // the catch below.
                reponse = service.DocumentRegistry_UpdateDocumentSet(request);

                var mySerializer2 = new XmlSerializer(typeof(RegistryResponseType));
                if (traces)
                {
                    using (var writer = new StreamWriter("responseUpdate.xml"))
                    {
                        mySerializer2.Serialize(writer, reponse);
                    }
                }
            }
            catch (Exception ex)
            {
                reponse.RegistryErrorList = new RegistryErrorList();
                reponse.RegistryErrorList.RegistryError = new RegistryError[1];
                reponse.RegistryErrorList.RegistryError[0] = new RegistryError();
                // The exception message goes into errorCode. codeContext gets the inner message,
                // or the same message again when there is none, so a fault without an inner
                // exception fills both fields with one text.
                reponse.RegistryErrorList.RegistryError[0].errorCode = ex.Message;
                if (ex.InnerException != null)
                    reponse.RegistryErrorList.RegistryError[0].codeContext = ex.InnerException.Message;
                else
                    reponse.RegistryErrorList.RegistryError[0].codeContext = ex.Message;
            }

            return reponse;

        }


        /// <summary>
        /// Méthode d'appel du service de récupération d'un document dans dans le DMP
        /// </summary>
        /// <param name="request">Message</param>
        /// <param name="vihfElt"></param>
        /// <returns></returns>
        public AdhocQueryResponse GetDocumentSet(AdhocQueryRequest request, System.Xml.XmlElement vihfElt)
        {
            // This action makes creerHeaderXML add mustUnderstand to both the Action and ReplyTo
            // elements.
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:ihe:iti:2007:RegistryStoredQuery", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            var mySerializer = new XmlSerializer(typeof(AdhocQueryRequest));
            if (traces)
            {
                using (var writer = new StreamWriter("requestGetDocuments.xml"))
                {
                    mySerializer.Serialize(writer, request);
                }
            }

            exporterVersLog("requestGetDocumentsTotal.xml", request, typeof(AdhocQueryRequest));

            AdhocQueryResponse reponse = new AdhocQueryResponse();
            try
            {
                reponse = service.DocumentRegistry_RegistryStoredQuery(request);

                var mySerializer2 = new XmlSerializer(typeof(AdhocQueryResponse));
                if (traces)
                {
                    using (var writer = new StreamWriter("responseGetDocuments.xml"))
                    {
                        mySerializer2.Serialize(writer, reponse);
                    }
                }

            }
            catch (Exception ex)
            {
                reponse.RegistryErrorList = new RegistryErrorList();
                reponse.RegistryErrorList.RegistryError = new RegistryError[1];
                reponse.RegistryErrorList.RegistryError[0] = new RegistryError();
                // Unlike UpdateDocumentSet, the coded fields are left empty and the text goes into
                // Value. For a fault with an inner exception, Value reads "outer : inner".
                reponse.RegistryErrorList.RegistryError[0].errorCode = "";
                reponse.RegistryErrorList.RegistryError[0].codeContext = "";
                reponse.RegistryErrorList.RegistryError[0].location = "";
                reponse.RegistryErrorList.RegistryError[0].severity = "";
                if (ex.InnerException != null) { 
                     reponse.RegistryErrorList.RegistryError[0].Value = ex.Message + " : " + ex.InnerException.Message;
                }
                else
                {
                    reponse.RegistryErrorList.RegistryError[0].Value = ex.Message;
                }
            }

            return reponse;
        }
    }
}
