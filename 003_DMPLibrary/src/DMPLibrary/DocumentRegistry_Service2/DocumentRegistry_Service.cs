namespace DMPLibrary.DocumentRegistry_Service2 {
using System.Xml.Serialization;
using System;
using System.ServiceModel;
using System.ComponentModel;
using System.Security.Cryptography.X509Certificates;


	
	[System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0")]
	public class ResponseOptionType {
		
		private ResponseOptionTypeReturnType returnTypeField;
		
		private bool returnComposedObjectsField;
		
		public ResponseOptionType() {
			this.returnTypeField = ResponseOptionTypeReturnType.RegistryObject;
			this.returnComposedObjectsField = false;
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute()]
		[System.ComponentModel.DefaultValueAttribute(ResponseOptionTypeReturnType.RegistryObject)]
		public ResponseOptionTypeReturnType returnType {
			get {
				return this.returnTypeField;
			}
			set {
				this.returnTypeField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute()]
		[System.ComponentModel.DefaultValueAttribute(false)]
		public bool returnComposedObjects {
			get {
				return this.returnComposedObjectsField;
			}
			set {
				this.returnComposedObjectsField = value;
			}
		}
	}
	
	/// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0")]
	// Mono's WCF names a message part after its type's root, not after the part.
	[System.Xml.Serialization.XmlRootAttribute("AdhocQueryRequest", Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0", IsNullable=false)]
	public class AdhocQueryRequest : RegistryRequestType {
		
		private ResponseOptionType responseOptionField;
		
		private AdhocQueryType adhocQueryField;
		
		private bool federatedField;
		
		private string federationField;
		
		private string startIndexField;
		
		private string maxResultsField;
		
		public AdhocQueryRequest() {
			this.federatedField = false;
			this.startIndexField = "0";
			this.maxResultsField = "-1";
		}
		
		/// <remarks/>
		public ResponseOptionType ResponseOption {
			get {
				return this.responseOptionField;
			}
			set {
				this.responseOptionField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute(Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:rim:3.0")]
		public AdhocQueryType AdhocQuery {
			get {
				return this.adhocQueryField;
			}
			set {
				this.adhocQueryField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute()]
		[System.ComponentModel.DefaultValueAttribute(false)]
		public bool federated {
			get {
				return this.federatedField;
			}
			set {
				this.federatedField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="anyURI")]
		public string federation {
			get {
				return this.federationField;
			}
			set {
				this.federationField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
		[System.ComponentModel.DefaultValueAttribute("0")]
		public string startIndex {
			get {
				return this.startIndexField;
			}
			set {
				this.startIndexField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
		[System.ComponentModel.DefaultValueAttribute("-1")]
		public string maxResults {
			get {
				return this.maxResultsField;
			}
			set {
				this.maxResultsField = value;
			}
		}
	}
	
	/// <remarks/>
	[System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2102.0")]
	[System.SerializableAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0")]
	// Mono's WCF names a message part after its type's root, not after the part.
	[System.Xml.Serialization.XmlRootAttribute("AdhocQueryResponse", Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0", IsNullable=false)]
	public class AdhocQueryResponse : RegistryResponseType {
		
		private IdentifiableType[] registryObjectListField;
		
		private string startIndexField;
		
		private string totalResultCountField;
		
		public AdhocQueryResponse() {
			this.startIndexField = "0";
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlElementAttribute(ElementName="cet_element_n_existe_pas_dans_le_xml")]
		public IdentifiableType[] RegistryObjectList {
			get {
				return this.registryObjectListField;
			}
			set {
				this.registryObjectListField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAnyElementAttribute()]
		public System.Xml.XmlElement[] AllElements;
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
		[System.ComponentModel.DefaultValueAttribute("0")]
		public string startIndex {
			get {
				return this.startIndexField;
			}
			set {
				this.startIndexField = value;
			}
		}
		
		/// <remarks/>
		[System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
		public string totalResultCount {
			get {
				return this.totalResultCountField;
			}
			set {
				this.totalResultCountField = value;
			}
		}
	}

	[System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
	public class AdhocQueryRequest_Request {
		
		[System.ServiceModel.MessageBodyMemberAttribute(Name="AdhocQueryRequest", Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0")]
		public AdhocQueryRequest CustomData { get; set; }
	}

	[System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
	public class AdhocQueryResponse_Response {
		
		[System.ServiceModel.MessageBodyMemberAttribute(Name="AdhocQueryResponse", Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:query:3.0")]
		public AdhocQueryResponse ResponseData { get; set; }
	}

	[System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
	public class SubmitObjectsRequest_Request {
		
		[System.ServiceModel.MessageBodyMemberAttribute(Name="SubmitObjectsRequest", Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:lcm:3.0")]
		public SubmitObjectsRequest CustomData { get; set; }
	}

	[System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
	public class RegistryResponseType_Response {
		
		[System.ServiceModel.MessageBodyMemberAttribute(Name="RegistryResponse", Namespace="urn:oasis:names:tc:ebxml-regrep:xsd:rs:3.0")]
		public RegistryResponseType ResponseData { get; set; }
	}
}
