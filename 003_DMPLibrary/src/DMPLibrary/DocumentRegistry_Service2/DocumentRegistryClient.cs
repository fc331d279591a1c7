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
        
       public RegistryResponseType DocumentRegistry_UpdateDocumentSet(SubmitObjectsRequest submitObjectsRequest) {
				SubmitObjectsRequest_Request inValue = new SubmitObjectsRequest_Request();
				inValue.CustomData= submitObjectsRequest;

            Task<RegistryResponseType_Response> task = Channel.DocumentRegistry_UpdateDocumentSetAsync(inValue);
			task.Wait();
            return task.Result.ResponseData;
        }
        
        /// <remarks/>
        public System.Threading.Tasks.Task<AdhocQueryResponse_Response> DocumentRegistry_RegistryStoredQueryAsync(AdhocQueryRequest_Request adhocQueryRequest) {
            return Channel.DocumentRegistry_RegistryStoredQueryAsync(adhocQueryRequest);
        }
        
       public AdhocQueryResponse DocumentRegistry_RegistryStoredQuery(AdhocQueryRequest adhocQueryRequest) {
				AdhocQueryRequest_Request inValue = new AdhocQueryRequest_Request();
				inValue.CustomData= adhocQueryRequest;

            Task<AdhocQueryResponse_Response> task = Channel.DocumentRegistry_RegistryStoredQueryAsync(inValue);
			task.Wait();
            return task.Result.ResponseData;
        }
    }
}
