// The DMP habilitation service (urn:si-dmp-habilitations: the professional's authorization on a
// patient's record, treating doctor role), as generated from the service's WSDL, with the members
// the DMP services use; its data classes and client stand in HabilitationsEndPointImplService.cs.
namespace DMPLibrary.HabilitationService {
    using System.Xml.Serialization;

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-habilitations")]
    public enum actionType {
        AJOUT,
        SUPPRESSION,
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-habilitations")]
    public enum roleType {
        MEDECIN_TRAITANT,
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:si-dmp-habilitations")]
    public enum modeType {
        NORMAL,
        BRIS_DE_GLACE,
        CENTRE_DE_REGULATION,
    }

    [System.ServiceModel.ServiceContractAttribute(Namespace = "urn:si-dmp-habilitations", ConfigurationName = "HabilitationService.IHabilitationsEndPointImplService")]
    public interface IHabilitationsEndPointImplService {
        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-habilitations:HabilitationsEndPoint:listAuthorizationByPatient", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        System.Threading.Tasks.Task<AuthorizationByPatientResponse> listAuthorizationByPatientAsync(modeType mode, bool modeSpecified);

        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-habilitations:HabilitationsEndPoint:setAuthorization", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        System.Threading.Tasks.Task<setAuthorizationResponse> setAuthorizationAsync(actionType action, string role);

        // The synchronous form of the same operation: Mono's WCF client runs only this one (its Task form gives no result there).
        [System.ServiceModel.OperationContractAttribute(Action = "urn:si-dmp-habilitations:HabilitationsEndPoint:setAuthorization", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        setAuthorizationResponse setAuthorization(actionType action, string role);
    }
}
