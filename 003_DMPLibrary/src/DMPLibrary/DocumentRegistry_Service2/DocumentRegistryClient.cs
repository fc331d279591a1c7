/*
 * Calls a document registry SOAP service for two operations, updating a document set and running a
 * stored query, through the Channel its base class supplies. The Async methods and the explicit
 * interface members pass the message-contract wrappers straight to Channel. The public synchronous
 * methods take the bare payload instead. They wrap it in a new request contract's CustomData and
 * return the reply's ResponseData, so callers never handle the wrapper types.
 */
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Threading.Tasks;
using System.Security.Cryptography.X509Certificates;
using DMPLibrary.DocumentRegistry_Service2;

namespace DMPLibrary.DocumentRegistry_Service2 {
    
    public class DocumentRegistryClient : AdvancedSoapHttpClientProtocol2<IDocumentRegistry_Service>, IDocumentRegistry_Service {

        public DocumentRegistryClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public DocumentRegistryClient(Binding binding, EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        /// <remarks/>
        public System.Threading.Tasks.Task<RegistryResponseType_Response> DocumentRegistry_UpdateDocumentSetAsync(SubmitObjectsRequest_Request submitObjectsRequest) {
            return Channel.DocumentRegistry_UpdateDocumentSetAsync(submitObjectsRequest);
        }
        
        /// <summary>
        /// Reachable only through an IDocumentRegistry_Service reference; class-typed callers see
        /// the public overload below that takes a bare SubmitObjectsRequest.
        /// </summary>
        RegistryResponseType_Response IDocumentRegistry_Service.DocumentRegistry_UpdateDocumentSet(SubmitObjectsRequest_Request request) {
            return Channel.DocumentRegistry_UpdateDocumentSet(request);
        }

        AdhocQueryResponse_Response IDocumentRegistry_Service.DocumentRegistry_RegistryStoredQuery(AdhocQueryRequest_Request request) {
            return Channel.DocumentRegistry_RegistryStoredQuery(request);
        }

       public RegistryResponseType DocumentRegistry_UpdateDocumentSet(SubmitObjectsRequest submitObjectsRequest) {
				// The contract is unwrapped (IsWrapped=false), so CustomData goes out directly as
				// the SubmitObjectsRequest body element.
				SubmitObjectsRequest_Request inValue = new SubmitObjectsRequest_Request();
				inValue.CustomData= submitObjectsRequest;

            return Channel.DocumentRegistry_UpdateDocumentSet(inValue).ResponseData;
        }
        
        /// <remarks/>
        public System.Threading.Tasks.Task<AdhocQueryResponse_Response> DocumentRegistry_RegistryStoredQueryAsync(AdhocQueryRequest_Request adhocQueryRequest) {
            return Channel.DocumentRegistry_RegistryStoredQueryAsync(adhocQueryRequest);
        }
        
       public AdhocQueryResponse DocumentRegistry_RegistryStoredQuery(AdhocQueryRequest adhocQueryRequest) {
				AdhocQueryRequest_Request inValue = new AdhocQueryRequest_Request();
				inValue.CustomData= adhocQueryRequest;

            return Channel.DocumentRegistry_RegistryStoredQuery(inValue).ResponseData;
        }
    }
}
