// The HL7v3 messages of the DMP patient services (urn:hl7-org:v3): patient query by
// demographics (PRPA_IN201305UV02/201306UV02, IHE PDQv3), record status (PRPA_IN201307UV02/
// 201308UV02), record creation (PRPA_IN201311UV02) and revision (PRPA_IN201314UV02), their
// data types, and the patients service contract IGDP_Service, as generated from the public
// HL7v3 schemas and the service's WSDL, with the members the DMP services use. Message header
// members that every interaction shares stand in MCCI_MT000100UV01Message.
namespace DMPLibrary.SoapService {
    using System.Xml.Serialization;

    /// <summary>
    /// Kept as a constant because attribute arguments must be compile-time constants; every
    /// XmlType, XmlRoot, ServiceContract and MessageBodyMember below takes it, so changing it moves
    /// all types and message elements into the new namespace together.
    /// </summary>
    public static class Hl7V3 {
        public const string Ns = "urn:hl7-org:v3";
    }

    // ---------------------------------------------------------------- data types

    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(BL))]
    [XmlIncludeAttribute(typeof(CV))]
    [XmlIncludeAttribute(typeof(CE))]
    [XmlIncludeAttribute(typeof(CS))]
    [XmlIncludeAttribute(typeof(PN))]
    [XmlIncludeAttribute(typeof(ST))]
    [XmlIncludeAttribute(typeof(II))]
    [XmlIncludeAttribute(typeof(TS))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public abstract class ANY {
        /// <summary>
        /// ANY is abstract, so a member declared as ANY must hold one of the concrete types listed
        /// in the includes above, and the serializer writes it with an xsi:type naming that type.
        /// nullFlavor is inherited by every data type in this section and, as a string attribute,
        /// is written only when not null.
        /// </summary>
        [XmlAttributeAttribute()]
        public string nullFlavor { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class BL : ANY {
        /// <summary>
        /// bool is a value type, so the serializer writes this attribute only when valueSpecified
        /// is true, and sets valueSpecified on reading when the attribute is present. Example:
        /// value = false with valueSpecified left false gives no value attribute at all, not
        /// value="false".
        /// </summary>
        [XmlAttributeAttribute()]
        public bool value { get; set; }
        /// <summary>
        /// XmlIgnore keeps the flag out of the XML; the serializer pairs it with value through the
        /// member-name-plus-Specified pattern.
        /// </summary>
        [XmlIgnoreAttribute()]
        public bool valueSpecified { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class II : ANY {
        /// <summary>
        /// Both are strings and each is written only when not null; an II with neither set and no
        /// nullFlavor comes out as an empty element.
        /// </summary>
        [XmlAttributeAttribute()]
        public string root { get; set; }
        [XmlAttributeAttribute()]
        public string extension { get; set; }
    }

    /// <summary>
    /// CE, CV and CS add no members, so every coded value in the messages carries just these three
    /// attributes. The include chain CD, CE, CV, CS lets a member declared as one of them hold a
    /// more derived one, written with xsi:type.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(CE))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class CD : ANY {
        [XmlAttributeAttribute()]
        public string code { get; set; }
        [XmlAttributeAttribute()]
        public string codeSystem { get; set; }
        [XmlAttributeAttribute()]
        public string displayName { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(CV))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class CE : CD {
    }

    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(CS))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class CV : CE {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class CS : CV {
    }

    /// <summary>
    /// ED and its subclasses ST, SC and the name and address parts carry their content as element
    /// text rather than as an attribute.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(ST))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class ED : ANY {
        /// <summary>
        /// With XmlText on a string array the serializer writes the pieces one after another as the
        /// element's character content and gathers text nodes into it on reading; null writes no
        /// content.
        /// </summary>
        [XmlTextAttribute()]
        public string[] Text { get; set; }
    }

    /// <summary>
    /// ST adds nothing to ED; its includes let a member declared as ST, such as semanticsText, hold
    /// an SC or a name or address part.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(SC))]
    [XmlIncludeAttribute(typeof(ENXP))]
    [XmlIncludeAttribute(typeof(ADXP))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class ST : ED {
    }

    /// <summary>
    /// SC is text plus a code pair, as used for a device's softwareName and an attention line's
    /// keyWordText.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class SC : ST {
        [XmlAttributeAttribute()]
        public string code { get; set; }
        [XmlAttributeAttribute()]
        public string codeSystem { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum EntityNamePartQualifier {
        /// <summary>
        /// Member names are written as they stand, so a qualifier can only be one of these
        /// uppercase codes; reading a token not listed here makes the whole deserialization fail.
        /// </summary>
        AC, AD, BR, CL, IN, LS, NB, PR, SP, TITLE, VV,
    }

    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(enfamily))]
    [XmlIncludeAttribute(typeof(engiven))]
    [XmlIncludeAttribute(typeof(enprefix))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class ENXP : ST {
        /// <summary>
        /// An array attribute is written as one space-separated list, for example qualifier="SP
        /// CL"; a null array omits the attribute.
        /// </summary>
        [XmlAttributeAttribute()]
        public EntityNamePartQualifier[] qualifier { get; set; }
    }

    /// <summary>
    /// TypeName sets the schema type name used in xsi:type; the element name family comes from the
    /// mapping on EN.Items, not from here.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "en.family", Namespace = Hl7V3.Ns)]
    public class enfamily : ENXP {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "en.given", Namespace = Hl7V3.Ns)]
    public class engiven : ENXP {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "en.prefix", Namespace = Hl7V3.Ns)]
    public class enprefix : ENXP {
    }

    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(PN))]
    [XmlIncludeAttribute(typeof(ON))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class EN : ANY {
        /// <summary>
        /// The runtime type of each item picks its element name: an enfamily item is written as
        /// family, engiven as given and enprefix as prefix, and reading does the reverse. A plain
        /// ENXP or any other subclass has no mapping here, so the serializer rejects it.
        /// </summary>
        [XmlElementAttribute("family", typeof(enfamily))]
        [XmlElementAttribute("given", typeof(engiven))]
        [XmlElementAttribute("prefix", typeof(enprefix))]
        public ENXP[] Items { get; set; }
        /// <summary>
        /// Text directly inside the name element; since members are written in declaration order,
        /// the part elements from Items come before this text.
        /// </summary>
        [XmlTextAttribute()]
        public string[] Text { get; set; }
    }

    /// <summary>
    /// Used for patient, person and contact names; where a member is declared EN, as in the query
    /// parameter value or an assigned person's name, a PN instance is written with xsi:type="PN".
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PN : EN {
    }

    /// <summary>
    /// Organization name with the same parts as EN; it types providerOrganization's name.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class ON : EN {
    }

    /// <summary>
    /// Address parts; AD.Items maps each of these subclasses to its element name the way EN.Items
    /// does for name parts.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(adxpstreetAddressLine))]
    [XmlIncludeAttribute(typeof(adxppostalCode))]
    [XmlIncludeAttribute(typeof(adxpcity))]
    [XmlIncludeAttribute(typeof(adxpcountry))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class ADXP : ST {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "adxp.streetAddressLine", Namespace = Hl7V3.Ns)]
    public class adxpstreetAddressLine : ADXP {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "adxp.postalCode", Namespace = Hl7V3.Ns)]
    public class adxppostalCode : ADXP {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "adxp.city", Namespace = Hl7V3.Ns)]
    public class adxpcity : ADXP {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "adxp.country", Namespace = Hl7V3.Ns)]
    public class adxpcountry : ADXP {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class AD : ANY {
        /// <summary>
        /// Each item's runtime type picks its element, for example adxpcity gives city and
        /// adxppostalCode gives postalCode; array order is document order, so several
        /// adxpstreetAddressLine items give several lines in sequence.
        /// </summary>
        [XmlElementAttribute("streetAddressLine", typeof(adxpstreetAddressLine))]
        [XmlElementAttribute("postalCode", typeof(adxppostalCode))]
        [XmlElementAttribute("city", typeof(adxpcity))]
        [XmlElementAttribute("country", typeof(adxpcountry))]
        public ADXP[] Items { get; set; }
        [XmlTextAttribute()]
        public string[] Text { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum TelecommunicationAddressUse {
        /// <summary>
        /// Member names are written as they stand, so use can only hold these codes.
        /// </summary>
        H, HP, HV, WP, DIR, PUB, BAD, TMP, AS, EC, MC, PG,
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class TEL : ANY {
        /// <summary>
        /// The address itself as a string, written only when not null.
        /// </summary>
        [XmlAttributeAttribute()]
        public string value { get; set; }
        /// <summary>
        /// Written as a space-separated list, for example use="H MC"; null omits it.
        /// </summary>
        [XmlAttributeAttribute()]
        public TelecommunicationAddressUse[] use { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(SXCM_TS))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class TS : ANY {
        /// <summary>
        /// The timestamp stays a string: nothing here parses or formats it, so the caller supplies
        /// the HL7 timestamp text and reads it back unchanged.
        /// </summary>
        [XmlAttributeAttribute()]
        public string value { get; set; }
    }

    /// <summary>
    /// SXCM_TS and IVL_TS carry only the inherited value; the include chain lets an effectiveTime
    /// declared SXCM_TS hold an IVL_TS, written with xsi:type="IVL_TS".
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(IVL_TS))]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class SXCM_TS : TS {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class IVL_TS : SXCM_TS {
    }

    // ---------------------------------------------------------------- structural codes

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum CommunicationFunctionType { RCV, RSP, SND, }

    /// <summary>
    /// Every enum in this section types an XML attribute with no Specified companion, so the
    /// serializer always writes it, and an unset field holds the first member. For these one-member
    /// enums that fixes the attribute: a device's classCode comes out as DEV without being set.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum EntityClassDevice { DEV, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum EntityDeterminerSpecific { INSTANCE, }

    /// <summary>
    /// Unset, determinerCode is written as INSTANCE; KIND appears only when assigned.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum EntityDeterminer { INSTANCE, KIND, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum EntityClass { PSN, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum EntityClassPerson { PSN, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum EntityClassOrganization { ORG, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ActClassControlAct { CACT, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ActClassRegistration { REG, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ActClassObservation { OBS, }

    /// <summary>
    /// Unset, a moodCode of this type is written as EVN; INT appears only when assigned.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum x_ActMoodIntentEvent { EVN, INT, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ActMood { EVN, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ActMoodRequest { RQO, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ActRelationshipHasSubject { SUBJ, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ParticipationTargetSubject { SBJ, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum ParticipationAuthorOriginator { AUT, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum RoleClassPatient { PAT, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum RoleClassContact { CON, }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum RoleClassAssignedEntity { ASSIGNED, }

    /// <summary>
    /// Read from the typeCode of each acknowledgement in an answer; a code not listed here makes
    /// the whole response fail to deserialize.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public enum AcknowledgementType { AA, AE, AR, CA, CE, CR, }

    // ---------------------------------------------------------------- message header (MCCI)

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000100UV01Device {
        /// <summary>
        /// XmlElement on an array writes each item as its own id element directly under the device,
        /// with no wrapping element; every array marked this way below is written the same way.
        /// </summary>
        [XmlElementAttribute("id")]
        public II[] id { get; set; }
        public SC softwareName { get; set; }
        [XmlAttributeAttribute()]
        public EntityClassDevice classCode { get; set; }
        [XmlAttributeAttribute()]
        public EntityDeterminerSpecific determinerCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000100UV01Receiver {
        public MCCI_MT000100UV01Device device { get; set; }
        /// <summary>
        /// The first member is RCV, so an unset typeCode already reads RCV for a receiver.
        /// </summary>
        [XmlAttributeAttribute()]
        public CommunicationFunctionType typeCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000100UV01Sender {
        public MCCI_MT000100UV01Device device { get; set; }
        /// <summary>
        /// Left unset, this is written as RCV because RCV is the first member; a sender carries SND
        /// only when it is assigned.
        /// </summary>
        [XmlAttributeAttribute()]
        public CommunicationFunctionType typeCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000100UV01AttentionLine {
        /// <summary>
        /// keyWordText names the item and value holds a concrete data type written with xsi:type;
        /// an incoming value without xsi:type cannot be turned into an instance of the abstract
        /// ANY.
        /// </summary>
        public SC keyWordText { get; set; }
        public ANY value { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000300UV01AcknowledgementDetail {
        /// <summary>
        /// The detail's code and text, read from the acknowledgement of an answer.
        /// </summary>
        public CE code { get; set; }
        public ED text { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000300UV01Acknowledgement {
        /// <summary>
        /// One acknowledgementDetail element per item, with no wrapping element.
        /// </summary>
        [XmlElementAttribute("acknowledgementDetail")]
        public MCCI_MT000300UV01AcknowledgementDetail[] acknowledgementDetail { get; set; }
        [XmlAttributeAttribute()]
        public AcknowledgementType typeCode { get; set; }
    }

    /// <summary>The transmission wrapper members every message carries.</summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000100UV01Message {
        /// <summary>
        /// The serializer writes these members in declaration order and before any member a derived
        /// message adds, so the header elements lead each message's XML; reordering these
        /// properties reorders the elements.
        /// </summary>
        public II id { get; set; }
        public TS creationTime { get; set; }
        public II interactionId { get; set; }
        public CS processingCode { get; set; }
        public CS processingModeCode { get; set; }
        public CS acceptAckCode { get; set; }
        /// <summary>
        /// One receiver element per item; the sender below is a single element.
        /// </summary>
        [XmlElementAttribute("receiver")]
        public MCCI_MT000100UV01Receiver[] receiver { get; set; }
        public MCCI_MT000100UV01Sender sender { get; set; }
        [XmlElementAttribute("attentionLine")]
        public MCCI_MT000100UV01AttentionLine[] attentionLine { get; set; }
    }

    /// <summary>The transmission wrapper of an answer: the header and its acknowledgements.</summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCCI_MT000300UV01Message : MCCI_MT000100UV01Message {
        /// <summary>
        /// Because base members come first, these elements follow the header and precede the
        /// controlActProcess of the answers that derive from this class.
        /// </summary>
        [XmlElementAttribute("acknowledgement")]
        public MCCI_MT000300UV01Acknowledgement[] acknowledgement { get; set; }
    }

    /// <summary>
    /// Carries only the shared header members and adds none of its own.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201314UV02MCCI_MT000100UV01Message : MCCI_MT000100UV01Message {
    }

    // ---------------------------------------------------------------- control act and query acks (MFMI, QUQI)

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MFMI_MT700711UV01QueryAck {
        /// <summary>
        /// The status of the query as the answering side reports it.
        /// </summary>
        public CS queryResponseCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MCAI_MT900001UV01DetectedIssueEvent {
        public CD code { get; set; }
        public ED text { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MFMI_MT700711UV01Reason {
        /// <summary>
        /// One detected issue, with its code and text; the record status answer lists these under
        /// reasonOf.
        /// </summary>
        public MCAI_MT900001UV01DetectedIssueEvent detectedIssueEvent { get; set; }
    }

    // ---------------------------------------------------------------- patient query by demographics (PDQv3)

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201306UV02LivingSubjectName {
        /// <summary>
        /// Declared as EN, so a PN placed here is written with xsi:type="PN"; one value element per
        /// item.
        /// </summary>
        [XmlElementAttribute("value")]
        public EN[] value { get; set; }
        public ST semanticsText { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201306UV02ParameterList {
        /// <summary>
        /// One livingSubjectName element per search name, each with its own values.
        /// </summary>
        [XmlElementAttribute("livingSubjectName")]
        public PRPA_MT201306UV02LivingSubjectName[] livingSubjectName { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201306UV02QueryByParameter {
        /// <summary>
        /// Identifies the query; queryId, statusCode and parameterList are written in this order.
        /// </summary>
        public II queryId { get; set; }
        public CS statusCode { get; set; }
        public PRPA_MT201306UV02ParameterList parameterList { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201305UV02QUQI_MT021001UV01ControlActProcess {
        /// <summary>
        /// The control act's code, written before queryByParameter.
        /// </summary>
        public CD code { get; set; }
        public PRPA_MT201306UV02QueryByParameter queryByParameter { get; set; }
        /// <summary>
        /// classCode is always written as CACT; moodCode is written as EVN unless set to INT.
        /// </summary>
        [XmlAttributeAttribute()]
        public ActClassControlAct classCode { get; set; }
        [XmlAttributeAttribute()]
        public x_ActMoodIntentEvent moodCode { get; set; }
    }

    /// <summary>
    /// With XmlRoot the root element takes the class name, PRPA_IN201305UV02, in the HL7 namespace;
    /// the header from the base class is written inside it before controlActProcess.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = Hl7V3.Ns)]
    [XmlRootAttribute(Namespace = Hl7V3.Ns, IsNullable = false)]
    public class PRPA_IN201305UV02 : MCCI_MT000100UV01Message {
        public PRPA_IN201305UV02QUQI_MT021001UV01ControlActProcess controlActProcess { get; set; }
        /// <summary>
        /// A string attribute on the root, written only when not null.
        /// </summary>
        [XmlAttributeAttribute()]
        public string ITSVersion { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201310UV02Person {
        [XmlElementAttribute("name")]
        public PN[] name { get; set; }
        /// <summary>
        /// Each candidate's demographics: names, birth time and addresses.
        /// </summary>
        public TS birthTime { get; set; }
        [XmlElementAttribute("addr")]
        public AD[] addr { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201310UV02Patient {
        [XmlElementAttribute("id")]
        public II[] id { get; set; }
        public CS statusCode { get; set; }
        /// <summary>
        /// With a single mapping, a patientPerson element is read into a PRPA_MT201310UV02Person
        /// held as object, so callers cast Item; any other type assigned here fails at
        /// serialization.
        /// </summary>
        [XmlElementAttribute("patientPerson", typeof(PRPA_MT201310UV02Person))]
        public object Item { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201306UV02MFMI_MT700711UV01Subject2 {
        public PRPA_MT201310UV02Patient patient { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201306UV02MFMI_MT700711UV01RegistrationEvent {
        public PRPA_IN201306UV02MFMI_MT700711UV01Subject2 subject1 { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201306UV02MFMI_MT700711UV01Subject1 {
        public PRPA_IN201306UV02MFMI_MT700711UV01RegistrationEvent registrationEvent { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201306UV02MFMI_MT700711UV01ControlActProcess {
        /// <summary>
        /// Each candidate is reached as subject[i].registrationEvent.subject1.patient, one subject
        /// element per item.
        /// </summary>
        [XmlElementAttribute("subject")]
        public PRPA_IN201306UV02MFMI_MT700711UV01Subject1[] subject { get; set; }
        public MFMI_MT700711UV01QueryAck queryAck { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = Hl7V3.Ns)]
    [XmlRootAttribute(Namespace = Hl7V3.Ns, IsNullable = false)]
    public class PRPA_IN201306UV02 : MCCI_MT000300UV01Message {
        public PRPA_IN201306UV02MFMI_MT700711UV01ControlActProcess controlActProcess { get; set; }
        [XmlAttributeAttribute()]
        public string ITSVersion { get; set; }
    }

    // ---------------------------------------------------------------- record status query (PRPA_IN201307UV02 / 201308UV02)

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201307UV02PatientIdentifier {
        /// <summary>
        /// The identifiers to look up, one value element per II.
        /// </summary>
        [XmlElementAttribute("value")]
        public II[] value { get; set; }
        public ST semanticsText { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201307UV02ParameterList {
        [XmlElementAttribute("patientIdentifier")]
        public PRPA_MT201307UV02PatientIdentifier[] patientIdentifier { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201307UV02QueryByParameter {
        public II queryId { get; set; }
        public CS statusCode { get; set; }
        public PRPA_MT201307UV02ParameterList parameterList { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201307UV02QUQI_MT021001UV01ControlActProcess {
        /// <summary>
        /// Reason codes written before queryByParameter, one reasonCode element each.
        /// </summary>
        [XmlElementAttribute("reasonCode")]
        public CE[] reasonCode { get; set; }
        public PRPA_MT201307UV02QueryByParameter queryByParameter { get; set; }
        [XmlAttributeAttribute()]
        public ActClassControlAct classCode { get; set; }
        [XmlAttributeAttribute()]
        public x_ActMoodIntentEvent moodCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = Hl7V3.Ns)]
    [XmlRootAttribute(Namespace = Hl7V3.Ns, IsNullable = false)]
    public class PRPA_IN201307UV02 : MCCI_MT000100UV01Message {
        /// <summary>
        /// Serialized under the root element PRPA_IN201307UV02, header first.
        /// </summary>
        public PRPA_IN201307UV02QUQI_MT021001UV01ControlActProcess controlActProcess { get; set; }
        [XmlAttributeAttribute()]
        public string ITSVersion { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201303UV02Patient {
        /// <summary>
        /// The record's identifiers and its status in the answer.
        /// </summary>
        [XmlElementAttribute("id")]
        public II[] id { get; set; }
        public CS statusCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201308UV02MFMI_MT700711UV01Subject2 {
        public PRPA_MT201303UV02Patient patient { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201308UV02MFMI_MT700711UV01RegistrationEvent {
        /// <summary>
        /// The registration's time range, written as an IVL_TS element before subject1.
        /// </summary>
        public IVL_TS effectiveTime { get; set; }
        public PRPA_IN201308UV02MFMI_MT700711UV01Subject2 subject1 { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201308UV02MFMI_MT700711UV01Subject1 {
        public PRPA_IN201308UV02MFMI_MT700711UV01RegistrationEvent registrationEvent { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201308UV02MFMI_MT700711UV01ControlActProcess {
        /// <summary>
        /// The patient is reached as subject[i].registrationEvent.subject1.patient, and issues the
        /// service reports come in reasonOf, each holding a detectedIssueEvent.
        /// </summary>
        [XmlElementAttribute("subject")]
        public PRPA_IN201308UV02MFMI_MT700711UV01Subject1[] subject { get; set; }
        [XmlElementAttribute("reasonOf")]
        public MFMI_MT700711UV01Reason[] reasonOf { get; set; }
        public MFMI_MT700711UV01QueryAck queryAck { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = Hl7V3.Ns)]
    [XmlRootAttribute(Namespace = Hl7V3.Ns, IsNullable = false)]
    public class PRPA_IN201308UV02 : MCCI_MT000300UV01Message {
        public PRPA_IN201308UV02MFMI_MT700711UV01ControlActProcess controlActProcess { get; set; }
        [XmlAttributeAttribute()]
        public string ITSVersion { get; set; }
    }

    // ---------------------------------------------------------------- record creation (PRPA_IN201311UV02)

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class COCT_MT030207UV07Person {
        /// <summary>
        /// Name and birth time of a contact person, the only type the contactParty mapping below
        /// accepts.
        /// </summary>
        [XmlElementAttribute("name")]
        public PN[] name { get; set; }
        public TS birthTime { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201301UV02ContactParty {
        /// <summary>
        /// Read into a COCT_MT030207UV07Person held as object, so callers cast; other types fail at
        /// serialization.
        /// </summary>
        [XmlElementAttribute("contactPerson", typeof(COCT_MT030207UV07Person))]
        public object Item { get; set; }
        [XmlAttributeAttribute()]
        public RoleClassContact classCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201301UV02Person {
        /// <summary>
        /// Written in the order name, telecom, administrativeGenderCode, birthTime, addr,
        /// contactParty, each array as repeated elements.
        /// </summary>
        [XmlElementAttribute("name")]
        public PN[] name { get; set; }
        [XmlElementAttribute("telecom")]
        public TEL[] telecom { get; set; }
        public CE administrativeGenderCode { get; set; }
        public TS birthTime { get; set; }
        [XmlElementAttribute("addr")]
        public AD[] addr { get; set; }
        [XmlElementAttribute("contactParty")]
        public PRPA_MT201301UV02ContactParty[] contactParty { get; set; }
        /// <summary>
        /// classCode is always written as PSN; determinerCode is written as INSTANCE unless set to
        /// KIND.
        /// </summary>
        [XmlAttributeAttribute()]
        public EntityClass classCode { get; set; }
        [XmlAttributeAttribute()]
        public EntityDeterminer determinerCode { get; set; }
    }

    /// <summary>
    /// Has no members, so an assigned contactPerson is written as an empty element and a null one
    /// is omitted.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class COCT_MT150003UV03Person {
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class COCT_MT150003UV03ContactParty {
        public COCT_MT150003UV03Person contactPerson { get; set; }
        [XmlAttributeAttribute()]
        public RoleClassContact classCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class COCT_MT150003UV03Organization {
        /// <summary>
        /// The organization's identifiers, names and contacts, each as repeated elements.
        /// </summary>
        [XmlElementAttribute("id")]
        public II[] id { get; set; }
        [XmlElementAttribute("name")]
        public ON[] name { get; set; }
        [XmlElementAttribute("contactParty")]
        public COCT_MT150003UV03ContactParty[] contactParty { get; set; }
        [XmlAttributeAttribute()]
        public EntityClassOrganization classCode { get; set; }
        [XmlAttributeAttribute()]
        public EntityDeterminerSpecific determinerCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201301UV02AdministrativeObservation {
        /// <summary>
        /// value is declared ANY, so it is written with xsi:type; a BL, for example, gives
        /// xsi:type="BL" and carries its value attribute only when valueSpecified is true.
        /// </summary>
        public CD code { get; set; }
        [XmlElementAttribute("effectiveTime")]
        public SXCM_TS[] effectiveTime { get; set; }
        public ANY value { get; set; }
        /// <summary>
        /// classCode OBS and moodCode EVN are single members, so both are always written with those
        /// values.
        /// </summary>
        [XmlAttributeAttribute()]
        public ActClassObservation classCode { get; set; }
        [XmlAttributeAttribute()]
        public ActMood moodCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201301UV02Subject4 {
        public PRPA_MT201301UV02AdministrativeObservation administrativeObservation { get; set; }
        /// <summary>
        /// Always written as SBJ.
        /// </summary>
        [XmlAttributeAttribute()]
        public ParticipationTargetSubject typeCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_MT201301UV02Patient {
        [XmlElementAttribute("id")]
        public II[] id { get; set; }
        public CS statusCode { get; set; }
        /// <summary>
        /// Read into a PRPA_MT201301UV02Person held as object, so callers cast; other types fail at
        /// serialization.
        /// </summary>
        [XmlElementAttribute("patientPerson", typeof(PRPA_MT201301UV02Person))]
        public object Item { get; set; }
        public COCT_MT150003UV03Organization providerOrganization { get; set; }
        /// <summary>
        /// One subjectOf element per administrative observation.
        /// </summary>
        [XmlElementAttribute("subjectOf")]
        public PRPA_MT201301UV02Subject4[] subjectOf { get; set; }
        [XmlAttributeAttribute()]
        public RoleClassPatient classCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class COCT_MT090003UV01Person {
        /// <summary>
        /// Declared as EN, so PN instances here are written with xsi:type="PN".
        /// </summary>
        [XmlElementAttribute("name")]
        public EN[] name { get; set; }
        [XmlAttributeAttribute()]
        public EntityClassPerson classCode { get; set; }
        [XmlAttributeAttribute()]
        public EntityDeterminerSpecific determinerCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class COCT_MT090003UV01AssignedEntity {
        /// <summary>
        /// The author's identifiers, role code, person and organization, written in this order.
        /// </summary>
        [XmlElementAttribute("id")]
        public II[] id { get; set; }
        public CE code { get; set; }
        [XmlElementAttribute("assignedPerson", typeof(COCT_MT090003UV01Person))]
        public object Item { get; set; }
        public COCT_MT150003UV03Organization representedOrganization { get; set; }
        [XmlAttributeAttribute()]
        public RoleClassAssignedEntity classCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class MFMI_MT700721UV01Author2 {
        /// <summary>
        /// The author's assigned entity; typeCode is always written as AUT.
        /// </summary>
        public COCT_MT090003UV01AssignedEntity assignedEntity { get; set; }
        [XmlAttributeAttribute()]
        public ParticipationAuthorOriginator typeCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201311UV02MFMI_MT700721UV01Subject2 {
        /// <summary>
        /// The patient to register; typeCode is always written as SBJ.
        /// </summary>
        public PRPA_MT201301UV02Patient patient { get; set; }
        [XmlAttributeAttribute()]
        public ParticipationTargetSubject typeCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201311UV02MFMI_MT700721UV01RegistrationRequest {
        /// <summary>
        /// classCode REG and moodCode RQO are single members and always written.
        /// </summary>
        public CS statusCode { get; set; }
        public PRPA_IN201311UV02MFMI_MT700721UV01Subject2 subject1 { get; set; }
        public MFMI_MT700721UV01Author2 author { get; set; }
        [XmlAttributeAttribute()]
        public ActClassRegistration classCode { get; set; }
        [XmlAttributeAttribute()]
        public ActMoodRequest moodCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201311UV02MFMI_MT700721UV01Subject1 {
        public PRPA_IN201311UV02MFMI_MT700721UV01RegistrationRequest registrationRequest { get; set; }
        [XmlAttributeAttribute()]
        public ActRelationshipHasSubject typeCode { get; set; }
        /// <summary>
        /// A bool with no Specified companion is always written, so this attribute reads false
        /// unless set to true.
        /// </summary>
        [XmlAttributeAttribute()]
        public bool contextConductionInd { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201311UV02MFMI_MT700721UV01ControlActProcess {
        [XmlElementAttribute("reasonCode")]
        public CE[] reasonCode { get; set; }
        /// <summary>
        /// The patient is reached as subject.registrationRequest.subject1.patient and the author as
        /// subject.registrationRequest.author.assignedEntity.
        /// </summary>
        public PRPA_IN201311UV02MFMI_MT700721UV01Subject1 subject { get; set; }
        [XmlAttributeAttribute()]
        public ActClassControlAct classCode { get; set; }
        [XmlAttributeAttribute()]
        public x_ActMoodIntentEvent moodCode { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = Hl7V3.Ns)]
    [XmlRootAttribute(Namespace = Hl7V3.Ns, IsNullable = false)]
    public class PRPA_IN201311UV02 : MCCI_MT000100UV01Message {
        /// <summary>
        /// Serialized under the root element PRPA_IN201311UV02, header first.
        /// </summary>
        public PRPA_IN201311UV02MFMI_MT700721UV01ControlActProcess controlActProcess { get; set; }
        [XmlAttributeAttribute()]
        public string ITSVersion { get; set; }
    }

    /// <summary>The application acknowledgement (MCCI_IN000002UV01) of a record creation.</summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201311UV02_ResponseType : MCCI_MT000300UV01Message {
    }

    /// <summary>The application acknowledgement (MCCI_IN000002UV01) of a record revision.</summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = Hl7V3.Ns)]
    public class PRPA_IN201314UV02_ResponseType : MCCI_MT000300UV01Message {
    }

    // ---------------------------------------------------------------- the patients service (GDP)

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201307UV02_Request {
        /// <summary>
        /// With IsWrapped false, the PRPA_IN201307UV02 element sits directly in the SOAP Body and
        /// CustomData's members form its content; the property name itself never appears on the
        /// wire.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "PRPA_IN201307UV02", Namespace = Hl7V3.Ns)]
        public PRPA_IN201307UV02 CustomData { get; set; }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201308UV02_Response {
        /// <summary>
        /// The answer's body element PRPA_IN201308UV02 is read into ResponseData.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "PRPA_IN201308UV02", Namespace = Hl7V3.Ns)]
        public PRPA_IN201308UV02 ResponseData { get; set; }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201311UV02_Request {
        /// <summary>
        /// The record creation message placed directly in the SOAP Body under its own element name.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "PRPA_IN201311UV02", Namespace = Hl7V3.Ns)]
        public PRPA_IN201311UV02 CustomData { get; set; }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201311UV02_ResponseType_Response {
        /// <summary>
        /// Creation and revision are both answered by an MCCI_IN000002UV01 element; the operation
        /// called picks which class it is read into.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "MCCI_IN000002UV01", Namespace = Hl7V3.Ns)]
        public PRPA_IN201311UV02_ResponseType ResponseData { get; set; }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201314UV02_Request {
        /// <summary>
        /// The revision message placed directly in the SOAP Body under the name PRPA_IN201314UV02.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "PRPA_IN201314UV02", Namespace = Hl7V3.Ns)]
        public PRPA_IN201314UV02 CustomData { get; set; }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201314UV02_ResponseType_Response {
        /// <summary>
        /// Read from an MCCI_IN000002UV01 element into the revision's acknowledgement class.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "MCCI_IN000002UV01", Namespace = Hl7V3.Ns)]
        public PRPA_IN201314UV02_ResponseType ResponseData { get; set; }
    }

    /// <summary>The DMP patients service: record status, creation and revision.</summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace = Hl7V3.Ns, ConfigurationName = "SoapService.IGDP_Service")]
    public interface IGDP_Service {
        /// <summary>
        /// Action is the SOAP action sent with each request, one per HL7 interaction; ReplyAction
        /// "*" accepts a reply with any action, and SupportFaults lets fault details be read
        /// through XmlSerializer too.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:hl7-org:v3:PRPA_IN201314UV02", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        System.Threading.Tasks.Task<PRPA_IN201314UV02_ResponseType_Response> PatientReviseAsync(PRPA_IN201314UV02_Request request);

        /// <summary>
        /// Sends a PRPA_IN201311UV02 and returns its MCCI_IN000002UV01 acknowledgement.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:hl7-org:v3:PRPA_IN201311UV02", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        System.Threading.Tasks.Task<PRPA_IN201311UV02_ResponseType_Response> PatientAddAsync(PRPA_IN201311UV02_Request request);

        /// <summary>
        /// Sends a PRPA_IN201307UV02 and returns the PRPA_IN201308UV02 answer.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:hl7-org:v3:PRPA_IN201307UV02", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        System.Threading.Tasks.Task<PRPA_IN201308UV02_Response> PatientGetDemographicsAsync(PRPA_IN201307UV02_Request request);

        // The synchronous forms of the same operations: Mono's WCF client runs only these (a Task form gives no result there).
        [System.ServiceModel.OperationContractAttribute(Action = "urn:hl7-org:v3:PRPA_IN201311UV02", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        PRPA_IN201311UV02_ResponseType_Response PatientAdd(PRPA_IN201311UV02_Request request);

        /// <summary>
        /// Same action and message types as PatientGetDemographicsAsync, blocking until the reply
        /// arrives.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:hl7-org:v3:PRPA_IN201307UV02", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        PRPA_IN201308UV02_Response PatientGetDemographics(PRPA_IN201307UV02_Request request);
    }
}

namespace DMPLibrary.RecherchePatientsPDQService {
    using DMPLibrary.SoapService;

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201305UV02_Request {
        /// <summary>
        /// The query sits directly in the SOAP Body as the PRPA_IN201305UV02 element.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "PRPA_IN201305UV02", Namespace = Hl7V3.Ns)]
        public PRPA_IN201305UV02 CustomData { get; set; }
    }

    [System.ServiceModel.MessageContractAttribute(IsWrapped = false)]
    public class PRPA_IN201306UV02_Response {
        /// <summary>
        /// The answer's PRPA_IN201306UV02 body element is read into ResponseData.
        /// </summary>
        [System.ServiceModel.MessageBodyMemberAttribute(Name = "PRPA_IN201306UV02", Namespace = Hl7V3.Ns)]
        public PRPA_IN201306UV02 ResponseData { get; set; }
    }

    /// <summary>The IHE PDQv3 supplier: patient query by demographics (ITI-47).</summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace = Hl7V3.Ns, ConfigurationName = "RecherchePatientsPDQService.IPDQSupplierService")]
    public interface IPDQSupplierService {
        /// <summary>
        /// Sends a PRPA_IN201305UV02 query and returns the PRPA_IN201306UV02 answer with its
        /// candidates.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:hl7-org:v3:PRPA_IN201305UV02", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        System.Threading.Tasks.Task<PRPA_IN201306UV02_Response> FindCandidatesQueryAsync(PRPA_IN201305UV02_Request request);

        // The synchronous forms of the same operation: Mono's WCF client runs only this one (its Task form gives no result there).
        [System.ServiceModel.OperationContractAttribute(Action = "urn:hl7-org:v3:PRPA_IN201305UV02", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        PRPA_IN201306UV02_Response FindCandidatesQuery(PRPA_IN201305UV02_Request request);
    }

    /// <summary>Synchronous wrapper over the channel's synchronous operation, as for the patients service client.</summary>
    public class PDQSupplierServiceClient : AdvancedSoapHttpClientProtocol2<IPDQSupplierService>, IPDQSupplierService {
        /// <summary>
        /// Passes the endpoint configuration name to the base type; the contract's
        /// ConfigurationName is the name such an entry refers to.
        /// </summary>
        public PDQSupplierServiceClient(string endpointConfigurationName) :
                base(endpointConfigurationName) {
        }

        /// <summary>
        /// For endpoints set up in code instead of configuration.
        /// </summary>
        public PDQSupplierServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
                base(binding, remoteAddress) {
        }

        /// <summary>
        /// Explicit, so it is reachable only through an IPDQSupplierService reference; it forwards
        /// the request envelope unchanged to the channel's synchronous operation.
        /// </summary>
        PRPA_IN201306UV02_Response IPDQSupplierService.FindCandidatesQuery(PRPA_IN201305UV02_Request request) {
            return base.Channel.FindCandidatesQuery(request);
        }

        /// <summary>
        /// Forwards to the Task form of the same operation on the channel.
        /// </summary>
        public System.Threading.Tasks.Task<PRPA_IN201306UV02_Response> FindCandidatesQueryAsync(PRPA_IN201305UV02_Request request) {
            return base.Channel.FindCandidatesQueryAsync(request);
        }

        /// <summary>
        /// Hides the envelopes from callers: a query q becomes a request with CustomData = q, goes
        /// through the synchronous operation, and only ResponseData is returned. A call on a
        /// PDQSupplierServiceClient variable with a bare PRPA_IN201305UV02 binds here, since the
        /// envelope overload is explicit.
        /// </summary>
        public PRPA_IN201306UV02 FindCandidatesQuery(PRPA_IN201305UV02 request) {
            PRPA_IN201305UV02_Request inValue = new PRPA_IN201305UV02_Request();
            inValue.CustomData = request;
            // Nothing here catches exceptions, so a fault or communication error from the channel
            // reaches the caller unchanged.
            return base.Channel.FindCandidatesQuery(inValue).ResponseData;
        }
    }
}
