/*
 * Client for the "habilitations" endpoint, which sets or clears the caller's role. The constructor
 * builds an HTTPS binding, and initialiserService attaches either the OAuth header or the
 * certificate. setAuthorization then builds the VIHF header for its action, stores it on the
 * endpoint's shared inspector and calls the service.
 */
using DMPLibrary.HabilitationService;
using DMPLibrary.SoapService;
using System;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Service d'habilitation pour changement de role
    /// </summary>
    class HabilitationSoapService : SoapServiceBase
    {
        private HabilitationsEndPointImplServiceClient service = null;

        /// <summary>
        /// Constructeur du service
        /// </summary>
        /// <param name="clientCertificate">Certificat</param>
        public HabilitationSoapService(X509Certificate2 clientCertificate)
        {
            // No MaxReceivedMessageSize is set here, so WCF's default reply limit applies.
            var binding1 = new WSHttpBinding(SecurityMode.Transport);
            
            var endpoint = new EndpointAddress(DMP_Domain + "/habilitations");

            binding1.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            service = new HabilitationsEndPointImplServiceClient(binding1, endpoint);

            // Also sets urlService, which creerHeaderXML writes into the header's To element.
            initialiserService<IHabilitationsEndPointImplService>(clientCertificate, service, "habilitations");
        }

        /// <summary>
        /// Méthode d'appel du service pour changement de role
        /// </summary>
        /// <param name="type">Type d'action</param>
        /// <param name="role">Role à appliquer</param>
        /// <param name="defineRole">Définition du role</param>
        /// <param name="vihfElt"></param>
        /// <returns></returns>
        public setAuthorizationResponse setAuthorization(actionType type, roleType role, Boolean defineRole, System.Xml.XmlElement vihfElt) {
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:si-dmp-habilitations:HabilitationsEndPoint:setAuthorization", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;
            // When defineRole is false, role is ignored and null is sent; for example,
            // setAuthorization(t, r, false, v) calls SetAuthorization(t, null).
            if (!defineRole)
            {
                return service.SetAuthorization(type, null);
            } else
            {
                return service.SetAuthorization(type, role);
            }
        }

        
    }
}
