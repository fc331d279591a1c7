/*
 * Attached to a WCF client endpoint as a behavior, it rewrites every outgoing request: its SOAP
 * headers are replaced by those in _headers, an HTTP Authorization header is set from oAuthHeader
 * when that is not empty, and, when tracing is on, request and reply are saved as XML files. One
 * instance is registered, so every call through the endpoint shares these two fields, and they
 * must be set before the call is sent.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Dispatcher;
using System.ServiceModel.Channels;
using System.Xml;
using System.ServiceModel.Description;

namespace DMPLibrary
{
    public class ContextMessageInspector : IClientMessageInspector, IEndpointBehavior
    {
        /// <summary>
        /// Must not be null when a request is sent, because BeforeSendRequest enumerates it; an
        /// empty array sends the message with no SOAP headers at all.
        /// </summary>
        public VihfSoapHeader[] _headers;
        public string oAuthHeader = "";

        #region IClientMessageInspector Membres

       

        public object BeforeSendRequest(ref Message request, IClientChannel channel)
        {
            object httpRequestMessageObject;
            HttpRequestMessageProperty httpRequestMessage;
	
            // An HTTP property already attached by the channel stack is reused, so headers set
            // elsewhere are kept; otherwise a new one is added to carry Authorization.
            if (request.Properties.TryGetValue(HttpRequestMessageProperty.Name, out httpRequestMessageObject))
            {
                 httpRequestMessage = httpRequestMessageObject as HttpRequestMessageProperty;
                
                
            }
            else
            {
                httpRequestMessage = new HttpRequestMessageProperty();
                request.Properties.Add(HttpRequestMessageProperty.Name, httpRequestMessage);
            }

            // Clearing drops every header the client already put on the message, addressing
            // headers such as Action included, so the envelope carries only what _headers
            // supplies.
            request.Headers.Clear();
             foreach (VihfSoapHeader header in _headers)
            {
                if (header.Name == "Action")
                {
                    string action = header.headerValue;
                }

                request.Headers.Add(header);
            }


             if (!string.IsNullOrEmpty(oAuthHeader))
             {
                 httpRequestMessage.Headers["Authorization"] = oAuthHeader;
             }

            // Each traced request overwrites the same file; going through XDocument saves it as
            // indented XML.
            if (SoapService.SoapServiceBase.traces)
                System.Xml.Linq.XDocument.Parse( request.ToString()).Save(CommonServices.cheminInstanceApplication + "/MessageSOAPEnvoye.xml");
         return null;
        }

        public void AfterReceiveReply(ref Message reply, object correlationState)
        {
            // The reply is written as plain text without parsing, and each one overwrites the
            // previous file.
            if (SoapService.SoapServiceBase.traces)
            {
                var sw = new System.IO.StreamWriter(CommonServices.cheminInstanceApplication + "/MessageSOAPRecu.xml");
                sw.Write(reply.ToString());
                sw.Flush();
                sw.Close();
            }
        }

        #endregion

        #region IEndpointBehavior Membres

        public void Validate(ServiceEndpoint endpoint)
        {
        }

        public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters)
        {
        }

        public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher)
        {
        }

        public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime)
        {
            // The same inspectors under their first name: Mono implements only this one.
            clientRuntime.MessageInspectors.Add(this);
        }

        #endregion
    }
}
