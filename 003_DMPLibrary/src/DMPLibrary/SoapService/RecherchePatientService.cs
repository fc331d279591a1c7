using DMPLibrary.RecherchePatientsPDQService;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Patient search client, at the "patientsPDQ" sub-path.
    /// </summary>
    class RecherchePatientService : SoapServiceBase
    {
        private PDQSupplierServiceClient service;
        public RecherchePatientService(X509Certificate2 clientCertificate)
        {
            // Its binding is built as the other DMP services build theirs: the endpoint configuration
            // that this name stood for is in no settings file.
            var binding1 = new System.ServiceModel.WSHttpBinding(System.ServiceModel.SecurityMode.Transport);
            binding1.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;
            service = new PDQSupplierServiceClient(binding1, new System.ServiceModel.EndpointAddress(DMP_Domain + "/patientsPDQ"));
            
            initialiserService<IPDQSupplierService>(clientCertificate, service, "patientsPDQ");
        }

        public PRPA_IN201306UV02 recherchePatient(PRPA_IN201305UV02 hl7rechercheMessage, System.Xml.XmlElement vihfElt )
        {
            // The VIHF assertion goes in the headers, as for the other patient services. The
            // request, the patient's identity, is written to disk only when [DMP] tracexmlrq=1 of
            // the program's ini asks for the traces; the reply is not logged.
            ContextMessageInspector forgeHeader = inspecteurEntetes(service.Endpoint);
            forgeHeader._headers = createNewArrayHeader("urn:hl7-org:v3:PRPA_IN201305UV02", vihfElt);
            forgeHeader.oAuthHeader = this.service.oAuthHeader;
            if (traces)
            {
                var mySerializer2 = new XmlSerializer(typeof(PRPA_IN201305UV02));
                using (var writer = new StreamWriter("requestRecherchePatient.xml"))
                {
                    mySerializer2.Serialize(writer, hl7rechercheMessage);
                }
            }

            return service.FindCandidatesQuery(hl7rechercheMessage);
        }

    }
}
