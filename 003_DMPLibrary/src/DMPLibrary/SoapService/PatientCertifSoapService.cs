using DMPLibrary.PatientCertifService;
using DMPLibrary.SoapService;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml.Serialization;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Service d'identification d'un patient
    /// </summary>
    class PatientCertifSoapService : SoapServiceBase
    {
        private PatientCertificationServiceClient service;

        /// <summary>
        /// Constructeur de la classe de service
        /// </summary>
        /// <param name="clientCertificate">Certificat</param>
        public PatientCertifSoapService(X509Certificate2 clientCertificate)
        {
            // The binding and address come from the named endpoint in the application
            // configuration, not from DMP_Domain. urlService still uses DMP_Domain plus
            // "patientCertif".
            service = new PatientCertificationServiceClient("PatientSpecificEndPointImplServiceSoapBinding");

            initialiserService<IPatientCertificationService>(clientCertificate, service, "patientCertif");
        }

        /// <summary>
        /// Méthode d'appel du service d'identification d'un patient
        /// </summary>
        /// <param name="patientNirOD">NIR obtenu par lecture de la CPS</param>
        /// <param name="dateNaiss">Date de naissance du patient</param>
        /// <param name="rangNaiss">Rang de naissance du patient</param>
        /// <param name="patientNirIndividu">NIR obtenu par lecture de la carte Vitale</param>
        /// <param name="vihfElt">Handler</param>
        /// <returns></returns>
        public DMPLibrary.PatientCertifService.PatientCertificationResponse findNIR(string patientNirOD, string dateNaiss, int rangNaiss, string patientNirIndividu, System.Xml.XmlElement vihfElt)
        {            
            ContextMessageInspector forgeHeader = new ContextMessageInspector();
            forgeHeader.oAuthHeader = this.service.oAuthHeader;

            // Only the client's own credentials are used for this call, because the inspector
            // above is never added to the endpoint behaviors.
            return service.IdentityCertification(patientNirOD, dateNaiss, rangNaiss, patientNirIndividu);
        }

    }
}
