// The IHE XDS.b document repository (urn:ihe:iti:xds-b:2007): provide and register a document
// set (ITI-41) and retrieve documents (ITI-43), as generated from the service's WSDL, with the
// members the DMP services use. The ebXML registry types come from DocumentRegistry_Service2.
namespace DMPLibrary.Tools.ihe.exchangeServices {
    using System.ServiceModel;
    using System.Threading.Tasks;
    using System.Xml.Serialization;
    using DMPLibrary.DocumentRegistry_Service2;

    /// <summary>
    /// The ITI-41 request body: the ebXML SubmitObjectsRequest that carries the metadata, followed
    /// by the content of each document. XmlSerializer writes it under the
    /// ProvideAndRegisterDocumentSetRequest root in the xds-b namespace.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:ihe:iti:xds-b:2007")]
    [XmlRootAttribute("ProvideAndRegisterDocumentSetRequest", Namespace = "urn:ihe:iti:xds-b:2007", IsNullable = false)]
    public class ProvideAndRegisterDocumentSetRequestType {
        /// <summary>
        /// This element goes in the ebXML lifecycle-management namespace given by
        /// EbXmlNamespaces.Lcm, not in xds-b. The repository therefore reads it as an
        /// lcm:SubmitObjectsRequest.
        /// </summary>
        [XmlElementAttribute(Namespace = EbXmlNamespaces.Lcm)]
        public SubmitObjectsRequest SubmitObjectsRequest { get; set; }
        /// <summary>
        /// Each array item becomes one repeated Document element with no wrapping element. A null
        /// array writes no Document element.
        /// </summary>
        [XmlElementAttribute("Document")]
        public ProvideAndRegisterDocumentSetRequestTypeDocument[] Document { get; set; }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = "urn:ihe:iti:xds-b:2007")]
    public class ProvideAndRegisterDocumentSetRequestTypeDocument {
        /// <summary>
        /// The anyURI id is how the repository matches this content to a document entry of the
        /// submitted metadata.
        /// </summary>
        [XmlAttributeAttribute(DataType = "anyURI")]
        public string id { get; set; }
        /// <summary>
        /// XmlText with base64Binary writes the bytes base64-encoded as the element's own text, not
        /// as a child element.
        /// </summary>
        [XmlTextAttribute(DataType = "base64Binary")]
        public byte[] Value { get; set; }
    }

    /// <summary>
    /// One document to fetch in ITI-43, named by its community, its repository and its document
    /// unique id.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute("DocumentRequest", Namespace = "urn:ihe:iti:xds-b:2007")]
    public class DocumentRequest {
        [XmlElementAttribute(DataType = "anyURI")]
        public string HomeCommunityId { get; set; }
        public string RepositoryUniqueId { get; set; }
        public string DocumentUniqueId { get; set; }
    }

    /// <summary>
    /// One returned document: the three identifiers of the request, its MIME type and its content.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(AnonymousType = true, Namespace = "urn:ihe:iti:xds-b:2007")]
    public class RetrieveDocumentSetResponseTypeDocumentResponse {
        [XmlElementAttribute(DataType = "anyURI")]
        public string HomeCommunityId { get; set; }
        public string RepositoryUniqueId { get; set; }
        public string DocumentUniqueId { get; set; }
        public string mimeType { get; set; }
        /// <summary>
        /// XmlSerializer decodes the base64 text into these bytes when the response is read.
        /// </summary>
        [XmlElementAttribute(DataType = "base64Binary")]
        public byte[] Document { get; set; }
    }

    /// <summary>
    /// The ITI-43 response: a RegistryResponse in the ebXML rs namespace carrying the status, then
    /// one DocumentResponse per returned document.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace = "urn:ihe:iti:xds-b:2007")]
    [XmlRootAttribute("RetrieveDocumentSetResponse", Namespace = "urn:ihe:iti:xds-b:2007", IsNullable = false)]
    public class RetrieveDocumentSetResponseType {
        [XmlElementAttribute(Namespace = EbXmlNamespaces.Rs)]
        public RegistryResponseType RegistryResponse { get; set; }
        [XmlElementAttribute("DocumentResponse")]
        public RetrieveDocumentSetResponseTypeDocumentResponse[] DocumentResponse { get; set; }
    }

    /// <summary>
    /// Unwrapped, so the SOAP body is the ProvideAndRegisterDocumentSetRequest element itself, with
    /// no operation element around it.
    /// </summary>
    [MessageContractAttribute(IsWrapped = false)]
    public class ProvideAndRegisterDocumentSetRequest_Request {
        [MessageBodyMemberAttribute(Name = "ProvideAndRegisterDocumentSetRequest", Namespace = "urn:ihe:iti:xds-b:2007")]
        public ProvideAndRegisterDocumentSetRequestType CustomData { get; set; }
    }

    /// <summary>
    /// Wrapped, so the SOAP body is a RetrieveDocumentSetRequest element in xds-b. The
    /// DocumentRequest elements sit directly inside it.
    /// </summary>
    [MessageContractAttribute(WrapperName = "RetrieveDocumentSetRequest", WrapperNamespace = "urn:ihe:iti:xds-b:2007", IsWrapped = true)]
    public class RetrieveDocumentSetRequest_Request {
        [MessageBodyMemberAttribute(Namespace = "urn:ihe:iti:xds-b:2007", Order = 0)]
        [XmlElementAttribute("DocumentRequest")]
        public DocumentRequest[] DocumentRequest { get; set; }
    }

    /// <summary>
    /// Unwrapped, so ResponseData is read from the root element of the reply body.
    /// </summary>
    [MessageContractAttribute(IsWrapped = false)]
    public class RetrieveDocumentSetResponse_Response {
        [MessageBodyMemberAttribute(Name = "RetrieveDocumentSetResponse", Namespace = "urn:ihe:iti:xds-b:2007")]
        public RetrieveDocumentSetResponseType ResponseData { get; set; }
    }

    /// <summary>
    /// ConfigurationName is the contract name that an endpoint configuration entry uses to refer to
    /// this interface.
    /// </summary>
    [ServiceContractAttribute(Namespace = "urn:ihe:iti:xds-b:2007", ConfigurationName = "ihe.exchangeServices.IDocumentRepositoryService")]
    public interface IDocumentRepositoryService {
        /// <summary>
        /// The repository dispatches on this Action, and ReplyAction "*" accepts a reply with any
        /// action. XmlSerializerFormat makes WCF use XmlSerializer, so the Xml attributes above
        /// apply; SupportFaults extends that to faults.
        /// </summary>
        [OperationContractAttribute(Action = "urn:ihe:iti:2007:ProvideAndRegisterDocumentSet-b", ReplyAction = "*")]
        [XmlSerializerFormatAttribute(SupportFaults = true)]
        Task<RegistryResponseType_Response> DocumentRepository_ProvideAndRegisterDocumentSet_bAsync(ProvideAndRegisterDocumentSetRequest_Request request);

        [OperationContractAttribute(Action = "urn:ihe:iti:2007:RetrieveDocumentSet", ReplyAction = "*")]
        [XmlSerializerFormatAttribute(SupportFaults = true)]
        Task<RetrieveDocumentSetResponse_Response> DocumentRepository_RetrieveDocumentSetAsync(RetrieveDocumentSetRequest_Request request);

        // The synchronous forms of the same operations: Mono's WCF client runs only these (a Task form gives no result there).
        [OperationContractAttribute(Action = "urn:ihe:iti:2007:ProvideAndRegisterDocumentSet-b", ReplyAction = "*")]
        [XmlSerializerFormatAttribute(SupportFaults = true)]
        RegistryResponseType_Response DocumentRepository_ProvideAndRegisterDocumentSet_b(ProvideAndRegisterDocumentSetRequest_Request request);

        /// <summary>
        /// Its name is the Task form's name without Async, and both share one Action, so WCF
        /// describes them as a single operation of the contract.
        /// </summary>
        [OperationContractAttribute(Action = "urn:ihe:iti:2007:RetrieveDocumentSet", ReplyAction = "*")]
        [XmlSerializerFormatAttribute(SupportFaults = true)]
        RetrieveDocumentSetResponse_Response DocumentRepository_RetrieveDocumentSet(RetrieveDocumentSetRequest_Request request);
    }

    /// <summary>
    /// Synchronous wrappers over the channel's synchronous operations, as for the registry client.
    /// </summary>
    public class DocumentRepositoryServiceClient : AdvancedSoapHttpClientProtocol2<IDocumentRepositoryService>, IDocumentRepositoryService {

        /// <summary>
        /// The binding and address go to the base class, which supplies the Channel typed as
        /// IDocumentRepositoryService that every method below calls.
        /// </summary>
        public DocumentRepositoryServiceClient(System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress) :
                base(binding, remoteAddress) {
        }

        /// <summary>
        /// This passes straight through to the channel's Task operation. By the interface's
        /// comment, this form gives no result under Mono.
        /// </summary>
        public Task<RegistryResponseType_Response> DocumentRepository_ProvideAndRegisterDocumentSet_bAsync(ProvideAndRegisterDocumentSetRequest_Request request) {
            return Channel.DocumentRepository_ProvideAndRegisterDocumentSet_bAsync(request);
        }

        public Task<RetrieveDocumentSetResponse_Response> DocumentRepository_RetrieveDocumentSetAsync(RetrieveDocumentSetRequest_Request request) {
            return Channel.DocumentRepository_RetrieveDocumentSetAsync(request);
        }

        /// <summary>
        /// This is implemented explicitly, so the synchronous operation is reached only through the
        /// interface. Callers of the class use the wrappers below.
        /// </summary>
        RegistryResponseType_Response IDocumentRepositoryService.DocumentRepository_ProvideAndRegisterDocumentSet_b(ProvideAndRegisterDocumentSetRequest_Request request) {
            return Channel.DocumentRepository_ProvideAndRegisterDocumentSet_b(request);
        }

        RetrieveDocumentSetResponse_Response IDocumentRepositoryService.DocumentRepository_RetrieveDocumentSet(RetrieveDocumentSetRequest_Request request) {
            return Channel.DocumentRepository_RetrieveDocumentSet(request);
        }

        /// <summary>
        /// Wraps the request type in its message contract, calls the synchronous operation and
        /// returns only the RegistryResponse from the body. The caller reads success from that
        /// response's status.
        /// </summary>
        public RegistryResponseType ProvideAndRegisterDocumentSetb(ProvideAndRegisterDocumentSetRequestType request) {
            ProvideAndRegisterDocumentSetRequest_Request inValue = new ProvideAndRegisterDocumentSetRequest_Request();
            inValue.CustomData = request;
            // This blocks until the reply arrives. A SOAP fault comes out of the channel as an
            // exception, not as a null result.
            return Channel.DocumentRepository_ProvideAndRegisterDocumentSet_b(inValue).ResponseData;
        }

        /// <summary>
        /// Each item of the array becomes one DocumentRequest element inside the wrapper. The
        /// result holds both the RegistryResponse and the DocumentResponse array.
        /// </summary>
        public RetrieveDocumentSetResponseType RetrieveDocumentSet(DocumentRequest[] request) {
            RetrieveDocumentSetRequest_Request inValue = new RetrieveDocumentSetRequest_Request();
            inValue.DocumentRequest = request;
            return Channel.DocumentRepository_RetrieveDocumentSet(inValue).ResponseData;
        }
    }
}
