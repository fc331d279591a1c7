namespace DMPLibrary.HabilitationService {
using System.Xml.Serialization;
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;


	internal class HabilitationsEndPointImplServiceClient : AdvancedSoapHttpClientProtocol2<IHabilitationsEndPointImplService>, IHabilitationsEndPointImplService {

		public HabilitationsEndPointImplServiceClient(string endpointConfigurationName) :
				base(endpointConfigurationName) {
		}

		public HabilitationsEndPointImplServiceClient(Binding binding, EndpointAddress remoteAddress) :
				base(binding, remoteAddress) {
		}

		public Task<AuthorizationByPatientResponse> listAuthorizationByPatientAsync(modeType mode, bool modeSpecified) {
			return Channel.listAuthorizationByPatientAsync(mode, modeSpecified);
		}

		public Task<setAuthorizationResponse> setAuthorizationAsync(actionType action, string role) {
			return Channel.setAuthorizationAsync(action, role);
		}

		setAuthorizationResponse IHabilitationsEndPointImplService.setAuthorization(actionType action, string role) {
			return Channel.setAuthorization(action, role);
		}

		public setAuthorizationResponse SetAuthorization(actionType action, Nullable<roleType> role) {
			string roleValue = null;
			if (role.HasValue) {
				roleValue = role.ToString();
			}

			return Channel.setAuthorization(action, roleValue);
		}
	}
	
	[System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:si-dmp-habilitations")]
	public class AuthorizationByPatientResponse {
		
		private AuthorizationByPatient[] listOfAuthorizationByPatientField;
		
		private string statusField;
		
		private string contextField;
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("listOfAuthorizationByPatient")]
		public AuthorizationByPatient[] listOfAuthorizationByPatient {
			get {
				return this.listOfAuthorizationByPatientField;
			}
			set {
				this.listOfAuthorizationByPatientField = value;
			}
		}
		
		/// <remarks/>
		public string status {
			get {
				return this.statusField;
			}
			set {
				this.statusField = value;
			}
		}
		
		/// <remarks/>
		public string context {
			get {
				return this.contextField;
			}
			set {
				this.contextField = value;
			}
		}
	}
	
	/// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:si-dmp-habilitations")]
	public class AuthorizationByPatient {
		
		private string nationalIdField;
		
		private string nationalIdTypeField;
		
		private string firstNameField;
		
		private string lastNameField;
		
		private string[] codeSpecialityField;
		
		private string[] libSpecialityField;
		
		private string startOfAuthorizationField;
		
		private string lastActionDateField;
		
		private modeType modeField;
		
		private bool modeFieldSpecified;
		
		private roleType[] specificRightField;
		
		/// <remarks/>
		public string nationalId {
			get {
				return this.nationalIdField;
			}
			set {
				this.nationalIdField = value;
			}
		}
		
		/// <remarks/>
		public string nationalIdType {
			get {
				return this.nationalIdTypeField;
			}
			set {
				this.nationalIdTypeField = value;
			}
		}
		
		/// <remarks/>
		public string firstName {
			get {
				return this.firstNameField;
			}
			set {
				this.firstNameField = value;
			}
		}
		
		/// <remarks/>
		public string lastName {
			get {
				return this.lastNameField;
			}
			set {
				this.lastNameField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("codeSpeciality")]
		public string[] codeSpeciality {
			get {
				return this.codeSpecialityField;
			}
			set {
				this.codeSpecialityField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("libSpeciality")]
		public string[] libSpeciality {
			get {
				return this.libSpecialityField;
			}
			set {
				this.libSpecialityField = value;
			}
		}
		
		/// <remarks/>
		public string startOfAuthorization {
			get {
				return this.startOfAuthorizationField;
			}
			set {
				this.startOfAuthorizationField = value;
			}
		}
		
		/// <remarks/>
		public string lastActionDate {
			get {
				return this.lastActionDateField;
			}
			set {
				this.lastActionDateField = value;
			}
		}
		
		/// <remarks/>
		public modeType mode {
			get {
				return this.modeField;
			}
			set {
				this.modeField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlIgnoreAttribute()]
		public bool modeSpecified {
			get {
				return this.modeFieldSpecified;
			}
			set {
				this.modeFieldSpecified = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute("specificRight")]
		public roleType[] specificRight {
			get {
				return this.specificRightField;
			}
			set {
				this.specificRightField = value;
			}
		}
	}
	
	/// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:si-dmp-habilitations")]
	public class setAuthorizationResponse {
		
		private string statusField;
		
		private string contextField;
		
		/// <remarks/>
		public string status {
			get {
				return this.statusField;
			}
			set {
				this.statusField = value;
			}
		}
		
		/// <remarks/>
		public string context {
			get {
				return this.contextField;
			}
			set {
				this.contextField = value;
			}
		}
	}
	
	/// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:si-dmp-habilitations")]
	public class setAuthorizationResponseOutput {
		
		private string statusField;
		
		private string contextField;
		
		/// <remarks/>
		public string status {
			get {
				return this.statusField;
			}
			set {
				this.statusField = value;
			}
		}
		
		/// <remarks/>
		public string context {
			get {
				return this.contextField;
			}
			set {
				this.contextField = value;
			}
		}
	}
}
