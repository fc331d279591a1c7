using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;
using System.Xml.Serialization;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Security;

namespace DMPLibrary
{
    public abstract class AdvancedSoapHttpClientProtocol2<TChannel> : ClientBase<TChannel> where TChannel : class
    {
        public VihfSoapHeader vihf;

        public void defineVihf(VihfSoapHeader vihf)
        {
            this.vihf = vihf;
        }

        public string oAuthHeader = "";

        protected AdvancedSoapHttpClientProtocol2(string endpointConfigurationName) :
            base(endpointConfigurationName)
        {
        }

        protected AdvancedSoapHttpClientProtocol2(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, new EndpointAddress(remoteAddress))
        {
        }

        protected AdvancedSoapHttpClientProtocol2(Binding binding, EndpointAddress remoteAddress) :
            base(binding, remoteAddress)
        {
        }

        protected AdvancedSoapHttpClientProtocol2(string endpointConfigurationName, EndpointAddress remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        protected override TChannel CreateChannel()
        {
            TChannel channelToBeSecured = base.CreateChannel();

            if (vihf != null)
            {
                if (OperationContext.Current == null)
                {
                    new OperationContextScope((IContextChannel)channelToBeSecured);
                }
                OperationContext.Current.OutgoingMessageHeaders.Add(vihf);
               
            }

            return channelToBeSecured;
        }
        
    }

    
}

namespace DMPLibrary.PatientsSpecificService
{
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.ServiceModel;
    using System.ComponentModel;
    using System.Threading.Tasks;
    using System.CodeDom.Compiler;

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class PatientSpecificEndPointClient : AdvancedSoapHttpClientProtocol2<PatientSpecificEndPoint>, PatientSpecificEndPoint
    {

        public PatientSpecificEndPointClient(string endpointConfigurationName) :
            base(endpointConfigurationName)
        {
        }

        public PatientSpecificEndPointClient(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public PatientSpecificEndPointClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        public PatientSpecificEndPointClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
            base(binding, remoteAddress)
        {
        }

        public PatientAccessResponse createPatientAccess(otpChannelTypeEnum type, string canal)
        {
            return base.Channel.createPatientAccess(type, canal);
        }

        public System.Threading.Tasks.Task<PatientAccessResponse> createPatientAccessAsync(otpChannelTypeEnum type, string canal)
        {
            return base.Channel.createPatientAccessAsync(type, canal);
        }

        public PatientListDataResponse patientList(string startDate, dateTypeEnum dateType)
        {
            return base.Channel.patientList(startDate, dateType);
        }

        public System.Threading.Tasks.Task<PatientListDataResponse> patientListAsync(string startDate, dateTypeEnum dateType)
        {
            return base.Channel.patientListAsync(startDate, dateType);
        }

        public PatientAccessResponse updatePatientAccess()
        {
            return base.Channel.updatePatientAccess();
        }

        public System.Threading.Tasks.Task<PatientAccessResponse> updatePatientAccessAsync()
        {
            return base.Channel.updatePatientAccessAsync();
        }



        public WebServiceResponse patientOTPUpdate(otpChannelTypeEnum type, string canal, actionTypeEnum action)
        {
            return base.Channel.patientOTPUpdate(type, canal, action);
        }

        public System.Threading.Tasks.Task<WebServiceResponse> patientOTPUpdateAsync(otpChannelTypeEnum type, string canal, actionTypeEnum action)
        {
            return base.Channel.patientOTPUpdateAsync(type, canal, action);
        }
    }

}

namespace DMPLibrary.PatientCertifService
{
    using System;
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System.ServiceModel;
    using System.Xml;

    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(PatientCertificationResponse))]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public class WebServiceResponse
    {

        private string statusField;

        private string contextField;

        /// <remarks/>
        public string status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        /// <remarks/>
        public string context
        {
            get
            {
                return this.contextField;
            }
            set
            {
                this.contextField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1099.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "urn:si-dmp-patients")]
    public class PatientCertificationResponse : WebServiceResponse
    {

        private string nirIndividuField;

        private string prenomField;

        private string nomUsuelField;

        private string nomPatronymiqueField;

        private string dateNaissanceField;

        /// <remarks/>
        public string nirIndividu
        {
            get
            {
                return this.nirIndividuField;
            }
            set
            {
                this.nirIndividuField = value;
            }
        }

        /// <remarks/>
        public string prenom
        {
            get
            {
                return this.prenomField;
            }
            set
            {
                this.prenomField = value;
            }
        }

        /// <remarks/>
        public string nomUsuel
        {
            get
            {
                return this.nomUsuelField;
            }
            set
            {
                this.nomUsuelField = value;
            }
        }

        /// <remarks/>
        public string nomPatronymique
        {
            get
            {
                return this.nomPatronymiqueField;
            }
            set
            {
                this.nomPatronymiqueField = value;
            }
        }

        /// <remarks/>
        public string dateNaissance
        {
            get
            {
                return this.dateNaissanceField;
            }
            set
            {
                this.dateNaissanceField = value;
            }
        }
    }
    

    public class PatientCertificationServiceClient : AdvancedSoapHttpClientProtocol2<IPatientCertificationService>, IPatientCertificationService
    {

        public PatientCertificationServiceClient(string endpointConfigurationName) :
            base(endpointConfigurationName)
        {
        }
        
        /// <remarks/>
        public System.Threading.Tasks.Task<PatientCertificationResponse> IdentityCertificationAsync(string nirOD, string dateNaissance, int rangNaissance, string nirIndividu)
        {
            return base.Channel.IdentityCertificationAsync(nirOD, dateNaissance, rangNaissance, nirIndividu);
        }
        /// <remarks/>
        public PatientCertificationResponse IdentityCertification(string nirOD, string dateNaissance, int rangNaissance, string nirIndividu)
        {

            var result = base.Channel.IdentityCertificationAsync(nirOD, dateNaissance, rangNaissance, nirIndividu);
            result.Wait();
            return result.Result;
        }
    }
}
