namespace Brinofen.POS.RPOS.SumToThirdParty
{
	using System;
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class RadiantDocumentActiveOperator {
		
		private string operatorIdField;
		
		private string operatorLastNameField;
		
		private string operatorFirstNameField;
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string OperatorId {
			get {
				return this.operatorIdField;
			}
			set {
				this.operatorIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string OperatorLastName {
			get {
				return this.operatorLastNameField;
			}
			set {
				this.operatorLastNameField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string OperatorFirstName {
			get {
				return this.operatorFirstNameField;
			}
			set {
				this.operatorFirstNameField = value;
			}
		}
	}
}
