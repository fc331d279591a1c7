// The DMP patient identity certification contract (urn:si-dmp-patients), as generated from the
// service's WSDL; its types stand beside its client in AdvancedSoapHttpClientProtocol2.cs.
namespace DMPLibrary.PatientCertifService {

    [System.ServiceModel.ServiceContractAttribute(Namespace = "urn:si-dmp-patients", ConfigurationName = "PatientCertifService.IPatientCertificationService")]
    public interface IPatientCertificationService {
        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientCertificationService:IdentityCertification", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        System.Threading.Tasks.Task<PatientCertificationResponse> IdentityCertificationAsync(string nirOD, string dateNaissance, int rangNaissance, string nirIndividu);
    }
}
