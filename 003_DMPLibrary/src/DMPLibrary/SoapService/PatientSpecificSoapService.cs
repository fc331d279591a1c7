using DMPLibrary.PatientsSpecificService;
using DMPLibrary.SoapService;
using System;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Opération du service patient spécifique
    /// </summary>
    class PatientSpecificSoapService : SoapServiceBase
    {
        private PatientSpecificEndPointClient service;

        /// <summary>
        /// Constructeur de la classe de service 
        /// </summary>
        /// <param name="clientCertificate">Certificat</param>
        public PatientSpecificSoapService(X509Certificate2 clientCertificate)
        {
            var binding1 = new WSHttpBinding(SecurityMode.Transport);
            // Raises the reply size limit to 50,000,000 bytes so long access histories fit.
            binding1.MaxReceivedMessageSize = 50000000;
            var endpoint = new EndpointAddress(DMP_Domain + "/patientsSpecific");

            binding1.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            service = new PatientSpecificEndPointClient(binding1, endpoint);
            
            initialiserService<PatientSpecificEndPoint>(clientCertificate, service, "patientsSpecific");
        }

        /// <summary>
        /// Méthode d'appel du service de création du code OTP
        /// </summary>
        /// <param name="channel">Canal de notification</param>
        /// <param name="canal">Adresse destinataire</param>
        /// <param name="vihfElt">Handler</param>
        /// <returns>Code OTP</returns>
        public PatientAccessResponse createPatientAccess(DMPLibrary.PatientsSpecificService.otpChannelTypeEnum channel, String canal, System.Xml.XmlElement vihfElt)
        {
            // For this action, creerHeaderXML sets mustUnderstand="true" on the Action header.
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:si-dmp-patients:PatientSpecificEndPoint:createPatientAccess", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            return service.createPatientAccess(channel, canal);
        }

        /// <summary>
        /// Méthode d'appel du service de suppression du code OTP
        /// </summary>
        /// <param name="channel">Canal de notification</param>
        /// <param name="canal">Adresse destinataire</param>
        /// <param name="vihfElt">Handler</param>
        /// <returns></returns>
        public WebServiceResponse patientOTPUpdate(otpChannelTypeEnum channel, String canal, System.Xml.XmlElement vihfElt)
        {
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:si-dmp-patients:PatientSpecificEndPoint:patientOTPUpdate", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            // The action is fixed to SUPPRESSION, so this method can only remove an OTP channel,
            // never add one.
            return service.patientOTPUpdate(channel, canal, DMPLibrary.PatientsSpecificService.actionTypeEnum.SUPPRESSION);
        }

        /// <summary>
        /// Méthode d'appel du service de récupération de l'historique d'accès au DMP d'un patient
        /// </summary>
        /// <param name="startDate">Date début</param>
        /// <param name="vihfElt">Handler</param>
        /// <param name="typeRecherche">Type d'historique souhaité</param>
        /// <returns></returns>
        public PatientListDataResponse patientListF(String startDate, System.Xml.XmlElement vihfElt, dateTypeEnum typeRecherche)
        {
            // The Action header sent here names the patientList operation.
            VihfSoapHeader[] headerNew = createNewArrayHeader("urn:si-dmp-patients:PatientSpecificEndPoint:patientList", vihfElt);
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = headerNew;
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            // startDate is passed as a string without formatting, so the caller must supply the
            // format the service expects.
            return service.patientList(startDate, typeRecherche);
        }
    }
}
