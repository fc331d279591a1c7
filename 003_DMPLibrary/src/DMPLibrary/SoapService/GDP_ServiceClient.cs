/*
 * Patient service client that passes each operation to the WCF channel from its generic base. The
 * wrapper request and response types are exposed directly, both as async methods and as explicit
 * interface implementations. Public overloads take the bare HL7 message, set it as CustomData and
 * return the reply's ResponseData. No headers are set here; callers such as PatientSoapService
 * configure the endpoint's inspector before calling.
 */
using System.Diagnostics.CodeAnalysis;
using System.ServiceModel;
using System.Threading.Tasks;
using System.Xml.Serialization;
using DMPLibrary.SoapService;


namespace DMPLibrary.SoapService {
    /// <summary>
    /// Synchronous wrappers. Each one packs the payload into its *_Request type, calls the channel
    /// (PatientRevise its async operation, waiting for it to complete), and unpacks ResponseData.
    /// </summary>
    public class GDP_ServiceClient : AdvancedSoapHttpClientProtocol2<IGDP_Service>, IGDP_Service {
        /// <summary>
        /// Binding and address come from the caller. Credentials are added afterwards by
        /// initialiserService.
        /// </summary>
        public GDP_ServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public System.Threading.Tasks.Task<PRPA_IN201314UV02_ResponseType_Response> PatientReviseAsync(PRPA_IN201314UV02_Request request) {
            return base.Channel.PatientReviseAsync(request);
        }
        
        public System.Threading.Tasks.Task<PRPA_IN201311UV02_ResponseType_Response> PatientAddAsync(PRPA_IN201311UV02_Request request) {
            return base.Channel.PatientAddAsync(request);
        }
        
        public System.Threading.Tasks.Task<PRPA_IN201308UV02_Response> PatientGetDemographicsAsync(PRPA_IN201307UV02_Request request) {
            return base.Channel.PatientGetDemographicsAsync(request);
        }
        
        /// <summary>
        /// These are reachable only through an IGDP_Service reference, which frees the public
        /// PatientAdd and PatientGetDemographics names for overloads that take bare messages.
        /// </summary>
        PRPA_IN201311UV02_ResponseType_Response IGDP_Service.PatientAdd(PRPA_IN201311UV02_Request request) {
            return base.Channel.PatientAdd(request);
        }

        PRPA_IN201308UV02_Response IGDP_Service.PatientGetDemographics(PRPA_IN201307UV02_Request request) {
            return base.Channel.PatientGetDemographics(request);
        }

        public PRPA_IN201314UV02_ResponseType PatientRevise(PRPA_IN201314UV02 request) { 
            PRPA_IN201314UV02_Request inValue = new PRPA_IN201314UV02_Request();
            inValue.CustomData = request;
            // Unlike the other two overloads, this one goes through the async operation and blocks
            // on Wait. A fault therefore surfaces as an AggregateException from Wait.
            System.Threading.Tasks.Task<PRPA_IN201314UV02_ResponseType_Response> retVal = base.Channel.PatientReviseAsync(inValue);
            retVal.Wait();
            return retVal.Result.ResponseData;
        }
        
        public PRPA_IN201311UV02_ResponseType PatientAdd(PRPA_IN201311UV02 request) { 
            PRPA_IN201311UV02_Request inValue = new PRPA_IN201311UV02_Request();
            inValue.CustomData = request;
            // Calls the synchronous operation, so a fault propagates as the exception itself.
            return base.Channel.PatientAdd(inValue).ResponseData;
        }
        
        public PRPA_IN201308UV02 PatientGetDemographics(PRPA_IN201307UV02 request) { 
            PRPA_IN201307UV02_Request inValue = new PRPA_IN201307UV02_Request();
            inValue.CustomData = request;
            return base.Channel.PatientGetDemographics(inValue).ResponseData;
        }
    }
}
