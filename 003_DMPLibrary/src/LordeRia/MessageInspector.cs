using static structures_publiques_generales;
using System;
using DMPLibrary.Tools;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace LordeRia
{
    /// <summary>
    /// WCF endpoint behaviour that registers itself as a client message inspector. Before each
    /// request it rebuilds the WS-Security header with assertions from CommonServices.factory and
    /// saves a copy of the request. After each reply it saves a copy of the reply.
    /// </summary>
    public class MessageInspector : IEndpointBehavior, IClientMessageInspector
    {
        private Boolean useVitale;
        private Boolean useAPCV;
        public Boolean accesDelegueParProxy;
        public string soapAction;
        public string RequestMessage;
        private string ResponseMessage;
        /// <summary>
        /// When accesDelegueParProxy is true, no professional assertion is added and the request is
        /// never sent. BeforeSendRequest fills RequestMessage and soapAction, then throws.
        /// </summary>
        public MessageInspector(Boolean useVitale, Boolean useAPCV, Boolean accesDelegueParProxy = false)
        {
            this.useVitale = useVitale;
            this.useAPCV = useAPCV;
            this.accesDelegueParProxy = accesDelegueParProxy;
        }

        public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters)
        {
        }

        public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime)
        {
            // The same instance is used for every call on the channel, so RequestMessage and
            // soapAction hold the last request built. MessageInspectors is the collection that
            // every runtime implements (Mono's ClientMessageInspectors throws NotImplemented).
            clientRuntime.MessageInspectors.Add(this);
        }

        public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher)
        {
        }

        public void Validate(ServiceEndpoint endpoint)
        {
        }

        //apres la reception de message de reponse du serveur
        public void AfterReceiveReply(ref Message reply, object correlationState)
        {
            // A parse failure here propagates to the caller. Only the file save is guarded, and a
            // failed save does not stop reply processing.
            XDocument message = XDocument.Parse(reply.ToString());
            try
            {
                message.Save(CommonServices.cheminInstanceApplication+"/TLSI/MessageSOAPRecu.xml");
            }
            catch (Exception ex)
            {
                
            }
        }

        //before le message sort du client vers le serveur
        public Object BeforeSendRequest(ref Message request, IClientChannel channel)
        {
            //transformation du message pour le mettre au format XDocument
            XDocument message = XDocument.Parse(request.ToString());
            //message d'exploration pour recupérer la balise du message en root
            XElement root = message.Root;
            //namespace du header wssecurity
            XNamespace wsse = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd";
            //racherche de balise "Security" dans le message pour ajout des assertions
            XElement header = message.Descendants(wsse + "Security").First();

            // The Security lookup above uses First(), which throws when the request has no
            // Security element. That lookup is outside this try.
            try
            {
                //suppression des anciennes assertions s'il y en a
                if (header.FirstNode != null)
                {
                    // Only the first child node is removed. The new assertions are appended after
                    // whatever remains.
                    header.FirstNode.Remove();
                }

                if (accesDelegueParProxy == false)
                {
                    // Reading AssertionPS can raise AssertionException. The handler below logs it,
                    // aborts the channel and returns.
                    header.Add(CommonServices.factory.AssertionPS.Root);
                }
            }
            catch (TLSi_AssertionLibrary.AssertionException ex)
            {
                // Log line layout: date;time;REQUETE;ERR;message details : full exception text,
                // one line per error.
                string msgErr = DateTime.Now.ToString("dd/MM/yyyy;HH:mm:ss:ff") + ";REQUETE;ERR;" + ex.Message + " details : " + ex.ToString() + "\r\n";
                StreamUtil.ExporterDataDansFichier(Encoding.UTF8.GetBytes(msgErr), CommonServices.cheminInstanceApplication+"/TLSI/FisiADR.log");

                channel.Abort();
                return null;
            }

            // Append order is professional, then patient-card, then app-card assertion.
            if (useVitale)
            {
                header.Add(CommonServices.factory.AssertionVitale.Root);
            }
            if (useAPCV)
            {
                header.Add(CommonServices.factory.AssertionAPCV.Root);
            }
            // The edited XDocument cannot be written back into the existing Message. It is
            // serialized without formatting into a stream and read back to build a new Message.
            MemoryStream mStream = new MemoryStream();
            StreamWriter sw = new StreamWriter(mStream);
            message.Save(sw, SaveOptions.DisableFormatting);
            // Rewinds the stream so the reader starts at the first byte and not at the end left by
            // Save.
            mStream.Position = 0;
            XmlReader reader1 = XmlReader.Create(mStream); // permet à partir du bytestream de le lire comme un flux Xml

            try
            {
                // Int32.MaxValue is the header size limit, so large assertion headers do not
                // exceed the quota.
                request = Message.CreateMessage(reader1, Int32.MaxValue, request.Version);//nécessité de refaire un message pour éviter une exception, maxvalue pour la lecture du flux XML
                this.RequestMessage = request.ToString();
                soapAction = request.Headers.Action;
            }
            catch (Exception ex)
            {
                // If CreateMessage throws, request still holds the original message, because the
                // assignment above did not happen.
                TLSI_librairie.AfficherPopUp(ex.Message,PopupErreurType.Erreur, "");
                return null;
            }
            if (accesDelegueParProxy == true)
            {
                // An exception from BeforeSendRequest cancels the call. The caller reads the
                // captured request from RequestMessage.
                throw new OperationCanceledException("SOAP capture only");
            }
            else
            {
                try
                {
                    XDocument doc = XDocument.Parse(this.RequestMessage);

                    //sauvegarde du message avec les assertions ajoutées
                    switch (reader1.NamespaceURI)
                    {
                        case "urn:ir:se_req_adr":
                            doc.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye_ADR.xml");
                            break;
                        case "urn:ir:si_reqmt":
                            message.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye_IMT.xml");
                            break;
                        case "http://www.cnamts.fr/INSiRecVit":
                        case "http://www.cnamts.fr/INSiRecSans":
                        case "http://www.cnamts.fr/INSiLot2/REQueteUnitaire":
                            message.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye_INS.xml");
                            break;
                        case "urn:ir:se_creerepresc":
                            doc.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye_EPrescription.xml");
                            break;
                        case "http://www.InterRegimes.fr/DeclarationMedecinTraitant":
                            message.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye_DMT.xml");
                            break;
                        case "http://www.sesam-vitale.fr/apcv/auth/1/0":
                            message.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye_AUTH_APCV.xml");
                            break;
                        case "http://www.sesam-vitale.fr/apcv/sign/1/0":
                            message.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye_SIGN_APCV.xml");
                            break;
                        default:
                            doc.Save(CommonServices.cheminInstanceApplication + "/TLSI/MessageSOAPEnvoye.xml");
                            break;
                    }


                    
                }
                catch (Exception e)
                {
                    TLSI_librairie.AfficherPopUp(e.Message,  PopupErreurType.Erreur,"") ;
                }
                // No correlation state is passed to AfterReceiveReply.
                return null;
            }

        }
    }
}
