namespace Brinofen.POS.RPOS.SumToThirdParty
{
	using System;
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class RadiantDocumentSiteInformation {
		
		private string storeIdField;
		
		private string storeNameField;
		
		private string addressField;
		
		private string cityField;
		
		private string stateField;
		
		private string zipCodeField;
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string StoreId {
			get {
				return this.storeIdField;
			}
			set {
				this.storeIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string StoreName {
			get {
				return this.storeNameField;
			}
			set {
				this.storeNameField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string Address {
			get {
				return this.addressField;
			}
			set {
				this.addressField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string City {
			get {
				return this.cityField;
			}
			set {
				this.cityField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string State {
			get {
				return this.stateField;
			}
			set {
				this.stateField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ZipCode {
			get {
				return this.zipCodeField;
			}
			set {
				this.zipCodeField = value;
			}
		}
	}
}
