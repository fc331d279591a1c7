// The DMP patient-specific service (urn:si-dmp-patients: patient web access and its OTP
// channels, list of the patients of a professional), as generated from the service's WSDL,
// with the members the DMP services use.
namespace DMPLibrary.PatientsSpecificService {
    using System.Xml.Serialization;

    /// <summary>
    /// The kind of one-time-password channel, which the OTP operations take as type. It is written
    /// as the member name, MAIL or MOBILE.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public enum otpChannelTypeEnum {
        MAIL,
        MOBILE,
    }

    /// <summary>
    /// The action argument of patientOTPUpdate. XmlSerializer sends the member name AJOUT or
    /// SUPPRESSION as text.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public enum actionTypeEnum {
        AJOUT,
        SUPPRESSION,
    }

    /// <summary>
    /// The dateType argument of patientList, sent by member name alongside startDate.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public enum dateTypeEnum {
        CREATION,
        ALIMENTATION,
    }

    /// <summary>
    /// Common result of the patient operations: status and context are plain child elements. The
    /// XmlInclude entries let a reply typed as WebServiceResponse be read as one of the two derived
    /// responses when the element carries xsi:type.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(PatientAccessResponse))]
    [XmlIncludeAttribute(typeof(PatientListDataResponse))]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public class WebServiceResponse {
        public string status { get; set; }
        public string context { get; set; }
    }

    /// <summary>
    /// Adds nothing to WebServiceResponse. It exists so the access operations return their own
    /// schema type.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public class PatientAccessResponse : WebServiceResponse {
    }

    /// <summary>
    /// With no members, the serializer maps none of an entry's child content. A caller gets one
    /// empty object per patientlistData element.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public class PatientListData {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public class PatientListDataResponse : WebServiceResponse {
        /// <summary>
        /// The element name keeps the schema's casing, patientlistData, and repeats once per entry
        /// with no wrapper.
        /// </summary>
        [XmlElementAttribute("patientlistData")]
        public PatientListData[] patientlistData { get; set; }
    }

    /// <summary>
    /// Each operation appears twice under one Action: a blocking form with XmlSerializerFormat and
    /// a Task form.
    /// </summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace = "urn:si-dmp-patients", ConfigurationName = "PatientsSpecificService.PatientSpecificEndPoint")]
    public interface PatientSpecificEndPoint {
        /// <summary>
        /// type picks the channel kind and canal is passed as given. Both share the Action of the
        /// Task form below.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:createPatientAccess", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        PatientAccessResponse createPatientAccess(otpChannelTypeEnum type, string canal);

        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:createPatientAccess", ReplyAction = "*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        System.Threading.Tasks.Task<PatientAccessResponse> createPatientAccessAsync(otpChannelTypeEnum type, string canal);

        /// <summary>
        /// startDate is a string, so the caller must format the date as the service expects.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:patientList", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        PatientListDataResponse patientList(string startDate, dateTypeEnum dateType);

        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:patientList", ReplyAction = "*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        System.Threading.Tasks.Task<PatientListDataResponse> patientListAsync(string startDate, dateTypeEnum dateType);

        /// <summary>
        /// Takes no arguments: the request carries only the operation element.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:updatePatientAccess", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        PatientAccessResponse updatePatientAccess();

        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:updatePatientAccess", ReplyAction = "*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        System.Threading.Tasks.Task<PatientAccessResponse> updatePatientAccessAsync();

        /// <summary>
        /// Returns the base WebServiceResponse, so only status and context come back.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:patientOTPUpdate", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        WebServiceResponse patientOTPUpdate(otpChannelTypeEnum type, string canal, actionTypeEnum action);

        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-patients:PatientSpecificEndPoint:patientOTPUpdate", ReplyAction = "*")]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        System.Threading.Tasks.Task<WebServiceResponse> patientOTPUpdateAsync(otpChannelTypeEnum type, string canal, actionTypeEnum action);
    }
}
