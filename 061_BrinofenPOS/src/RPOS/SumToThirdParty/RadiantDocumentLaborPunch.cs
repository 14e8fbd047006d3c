namespace Brinofen.POS.RPOS.SumToThirdParty
{
	using System;
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class RadiantDocumentLaborPunch {
		
		private string deviceIdField;
		
		private RadiantDocumentLaborPunchPunch[] punchField;
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string DeviceId {
			get {
				return this.deviceIdField;
			}
			set {
				this.deviceIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("Punch", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentLaborPunchPunch[] Punch {
			get {
				return this.punchField;
			}
			set {
				this.punchField = value;
			}
		}
	}
}
