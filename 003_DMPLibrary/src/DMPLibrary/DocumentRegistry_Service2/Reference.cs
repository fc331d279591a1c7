// The ebXML registry types (ebRIM, ebRS and LCM 3.0 schemas) and the XDS.b registry contract, as
// generated from the service's WSDL, with the members the DMP services use.
namespace DMPLibrary.DocumentRegistry_Service2 {
    using System.Xml.Serialization;

    /// <summary>
    /// The four ebXML 3.0 namespace URIs that the XmlType, XmlArray and XmlArrayItem attributes
    /// below point to. They place each element in its own schema: rim for registry objects, rs for
    /// requests and responses, lcm for the submit request and query for stored query options.
    /// </summary>
    public static class EbXmlNamespaces {
        public const string Rim = "urn:oasis:names:tc:ebxml-regrep:xsd:rim:3.0";
        public const string Rs = "urn:oasis:names:tc:ebxml-regrep:xsd:rs:3.0";
        public const string Lcm = "urn:oasis:names:tc:ebxml-regrep:xsd:lcm:3.0";
        public const string Query = "urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0";
    }

    /// <summary>
    /// XmlSerializer writes an enum value as its member name. These names must therefore match the
    /// schema's returnType text exactly, and renaming one changes what goes on the wire.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Query)]
    public enum ResponseOptionTypeReturnType {
        ObjectRef,
        RegistryObject,
        LeafClass,
        LeafClassWithRepositoryItem,
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "ValueListType", Namespace = EbXmlNamespaces.Rim)]
    public class ValueListType {
        /// <summary>
        /// With XmlElement on an array, XmlSerializer writes one Value child per string and no
        /// wrapping element. A null array writes no Value elements at all.
        /// </summary>
        [XmlElementAttribute("Value")]
        public string[] Value { get; set; }
    }

    /// <summary>
    /// A slot is a named list of strings. name and slotType go out as attributes, and the strings
    /// go into the ValueList child. Registry objects carry slots through IdentifiableType.Slot, and
    /// requests and responses carry them through their slot lists.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "SlotType1", Namespace = EbXmlNamespaces.Rim)]
    public class SlotType1 {
        public ValueListType ValueList { get; set; }
        [XmlAttributeAttribute()]
        public string name { get; set; }
        [XmlAttributeAttribute()]
        public string slotType { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class LocalizedStringType {
        /// <summary>
        /// lang has Qualified form in the XML namespace, so it serialises as xml:lang rather than
        /// as a plain lang attribute.
        /// </summary>
        [XmlAttributeAttribute(Form = System.Xml.Schema.XmlSchemaForm.Qualified, Namespace = "http://www.w3.org/XML/1998/namespace")]
        public string lang { get; set; }
        [XmlAttributeAttribute()]
        public string charset { get; set; }
        [XmlAttributeAttribute()]
        public string value { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class InternationalStringType {
        [XmlElementAttribute("LocalizedString")]
        public LocalizedStringType[] LocalizedString { get; set; }
    }

    /// <summary>
    /// XmlInclude is what lets a property or array typed IdentifiableType hold a RegistryObjectType
    /// or one of its subclasses. The serializer then marks the runtime type with xsi:type.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(RegistryObjectType))]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class IdentifiableType {
        [XmlElementAttribute("Slot")]
        public SlotType1[] Slot { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string id { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string home { get; set; }
    }

    /// <summary>
    /// The XmlInclude list names each subclass the serializer must know in advance. A new subtype
    /// stored in an IdentifiableType or RegistryObjectType slot fails to serialise unless it is
    /// added here.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(ClassificationType))]
    [XmlIncludeAttribute(typeof(ExternalIdentifierType))]
    [XmlIncludeAttribute(typeof(ExtrinsicObjectType))]
    [XmlIncludeAttribute(typeof(RegistryPackageType))]
    [XmlIncludeAttribute(typeof(AssociationType1))]
    [XmlIncludeAttribute(typeof(AdhocQueryType))]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class RegistryObjectType : IdentifiableType {
        public InternationalStringType Name { get; set; }
        public InternationalStringType Description { get; set; }
        [XmlElementAttribute("Classification")]
        public ClassificationType[] Classification { get; set; }
        [XmlElementAttribute("ExternalIdentifier")]
        public ExternalIdentifierType[] ExternalIdentifier { get; set; }
        /// <summary>
        /// In ebRIM, lid is the logical id that the versions of one object share, while the
        /// inherited id names a single version.
        /// </summary>
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string lid { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string objectType { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string status { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class ClassificationType : RegistryObjectType {
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string classificationScheme { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string classifiedObject { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string classificationNode { get; set; }
        [XmlAttributeAttribute()]
        public string nodeRepresentation { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class ExternalIdentifierType : RegistryObjectType {
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string registryObject { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string identificationScheme { get; set; }
        [XmlAttributeAttribute()]
        public string value { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class ExtrinsicObjectType : RegistryObjectType {
        [XmlAttributeAttribute()]
        public string mimeType { get; set; }
        /// <summary>
        /// DefaultValue(false) makes XmlSerializer leave the attribute out whenever isOpaque is
        /// false, so only a true value is written.
        /// </summary>
        [XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute(false)]
        public bool isOpaque { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class RegistryPackageType : RegistryObjectType {
        /// <summary>
        /// Each entry's element name comes from its runtime type: ExtrinsicObject, Classification
        /// or Association. Any other IdentifiableType subtype falls back to the Identifiable
        /// element with xsi:type.
        /// </summary>
        [XmlArrayItemAttribute("Identifiable", typeof(IdentifiableType), IsNullable = false)]
        [XmlArrayItemAttribute("ExtrinsicObject", typeof(ExtrinsicObjectType), IsNullable = false)]
        [XmlArrayItemAttribute("Classification", typeof(ClassificationType), IsNullable = false)]
        [XmlArrayItemAttribute("Association", typeof(AssociationType1), IsNullable = false)]
        public IdentifiableType[] RegistryObjectList { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName = "AssociationType1", Namespace = EbXmlNamespaces.Rim)]
    public class AssociationType1 : RegistryObjectType {
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string associationType { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string sourceObject { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string targetObject { get; set; }
    }

    /// <summary>
    /// Declares no members of its own. A query object carries only what RegistryObjectType and
    /// IdentifiableType give it, such as id and slots.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rim)]
    public class AdhocQueryType : RegistryObjectType {
    }

    /// <summary>
    /// The base of the registry requests. RequestSlotList has XmlArrayItem but no XmlArray, so it
    /// is written as a RequestSlotList wrapper in the rs namespace holding Slot items in the rim
    /// namespace.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(SubmitObjectsRequest))]
    [XmlIncludeAttribute(typeof(AdhocQueryRequest))]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rs)]
    public class RegistryRequestType {
        [XmlArrayItemAttribute("Slot", Namespace = EbXmlNamespaces.Rim, IsNullable = false)]
        public SlotType1[] RequestSlotList { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string id { get; set; }
        [XmlAttributeAttribute()]
        public string comment { get; set; }
    }

    /// <summary>
    /// AnonymousType means the rs schema declares this type inline inside its element. Value is
    /// mapped with XmlText, so the error message is the element's text content and the other four
    /// fields are attributes.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = EbXmlNamespaces.Rs)]
    public class RegistryError {
        [XmlAttributeAttribute()]
        public string codeContext { get; set; }
        [XmlAttributeAttribute()]
        public string errorCode { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string severity { get; set; }
        [XmlAttributeAttribute()]
        public string location { get; set; }
        [XmlTextAttribute()]
        public string Value { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = EbXmlNamespaces.Rs)]
    public class RegistryErrorList {
        /// <summary>
        /// RegistryError entries sit directly under RegistryErrorList with no wrapper.
        /// highestSeverity is an attribute of the list itself.
        /// </summary>
        [XmlElementAttribute("RegistryError")]
        public RegistryError[] RegistryError { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string highestSeverity { get; set; }
    }

    /// <summary>
    /// XmlRoot lets a RegistryResponse element be read as the document root. XmlInclude of
    /// AdhocQueryResponse lets the same base type carry a query response. RegistryErrorList is
    /// omitted when null.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlIncludeAttribute(typeof(AdhocQueryResponse))]
    [XmlTypeAttribute(Namespace = EbXmlNamespaces.Rs)]
    [XmlRootAttribute("RegistryResponse", Namespace = EbXmlNamespaces.Rs, IsNullable = false)]
    public class RegistryResponseType {
        [XmlArrayItemAttribute("Slot", Namespace = EbXmlNamespaces.Rim, IsNullable = false)]
        public SlotType1[] ResponseSlotList { get; set; }
        public RegistryErrorList RegistryErrorList { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string status { get; set; }
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string requestId { get; set; }
    }

    /// <summary>
    /// The root element of a metadata update, in the lcm namespace. XmlArray moves
    /// RegistryObjectList into the rim namespace, and each entry's element name is chosen by its
    /// runtime type from the six listed.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = EbXmlNamespaces.Lcm)]
    [XmlRootAttribute(Namespace = EbXmlNamespaces.Lcm, IsNullable = false)]
    public class SubmitObjectsRequest : RegistryRequestType {
        [XmlArrayAttribute(Namespace = EbXmlNamespaces.Rim)]
        [XmlArrayItemAttribute("Identifiable", typeof(IdentifiableType), IsNullable = false)]
        [XmlArrayItemAttribute("ExtrinsicObject", typeof(ExtrinsicObjectType), IsNullable = false)]
        [XmlArrayItemAttribute("RegistryPackage", typeof(RegistryPackageType), IsNullable = false)]
        [XmlArrayItemAttribute("Classification", typeof(ClassificationType), IsNullable = false)]
        [XmlArrayItemAttribute("ExternalIdentifier", typeof(ExternalIdentifierType), IsNullable = false)]
        [XmlArrayItemAttribute("Association", typeof(AssociationType1), IsNullable = false)]
        public IdentifiableType[] RegistryObjectList { get; set; }
    }

    /// <summary>The XDS.b document registry: metadata update (ITI-57) and stored query (ITI-18).</summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace = "urn:ihe:iti:xds-b:2007", ConfigurationName = "DocumentRegistry_Service2.IDocumentRegistry_Service")]
    public interface IDocumentRegistry_Service {
        /// <summary>
        /// ReplyAction "*" accepts a reply with any action. SupportFaults makes WCF use the
        /// XmlSerializer for SOAP fault details as well.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:ihe:iti:2010:UpdateDocumentSet", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        System.Threading.Tasks.Task<RegistryResponseType_Response> DocumentRegistry_UpdateDocumentSetAsync(SubmitObjectsRequest_Request request);

        // The synchronous forms of the same operations: Mono's WCF client runs only these (a Task form gives no result there).
        [System.ServiceModel.OperationContractAttribute(Action = "urn:ihe:iti:2010:UpdateDocumentSet", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        RegistryResponseType_Response DocumentRegistry_UpdateDocumentSet(SubmitObjectsRequest_Request request);

        /// <summary>
        /// Same Action as the Task form below. The two are the blocking and awaitable forms of one
        /// registry stored query call.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "urn:ihe:iti:2007:RegistryStoredQuery", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        AdhocQueryResponse_Response DocumentRegistry_RegistryStoredQuery(AdhocQueryRequest_Request request);

        [System.ServiceModel.OperationContractAttribute(Action = "urn:ihe:iti:2007:RegistryStoredQuery", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults = true)]
        System.Threading.Tasks.Task<AdhocQueryResponse_Response> DocumentRegistry_RegistryStoredQueryAsync(AdhocQueryRequest_Request request);
    }
}
