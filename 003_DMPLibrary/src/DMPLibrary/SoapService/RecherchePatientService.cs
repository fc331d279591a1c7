using DMPLibrary.RecherchePatientsPDQService;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;

namespace DMPLibrary.SoapService
{
    /// <summary>
    /// Patient search client. Its binding comes from the named configuration endpoint, and
    /// urlService uses the "patientsPDQ" sub-path.
    /// </summary>
    class RecherchePatientService : SoapServiceBase
    {
        private PDQSupplierServiceClient service;
        public RecherchePatientService(X509Certificate2 clientCertificate)
        {
            service = new PDQSupplierServiceClient("PatientSpecificEndPointImplServiceSoapBinding");
            
            initialiserService<IPDQSupplierService>(clientCertificate, service, "patientsPDQ");
        }

        public PRPA_IN201306UV02 recherchePatient(PRPA_IN201305UV02 hl7rechercheMessage, System.Xml.XmlElement vihfElt )
        {
            // Only the request is written to disk. No headers are built and the reply is not
            // logged.
            var mySerializer2 = new XmlSerializer(typeof(PRPA_IN201305UV02));
            using (var writer = new StreamWriter("requestRecherchePatient.xml"))
            {
                mySerializer2.Serialize(writer, hl7rechercheMessage);
            }

            return service.FindCandidatesQuery(hl7rechercheMessage);
        }

    }
}
