namespace Brinofen.POS.RPOS.SumToThirdParty
{
	using System;
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	[System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
	public class RadiantDocument {
		
		private RadiantDocumentSiteInformation[] siteInformationField;
		
		private RadiantDocumentActiveOperator[] activeOperatorField;
		
		private RadiantDocumentCouponByEmployeeShift[] couponByEmployeeShiftField;
		
		private RadiantDocumentDiscountByEmployeeShift[] discountByEmployeeShiftField;
		
		private RadiantDocumentDrawerEventByMopEmployeeShift[] drawerEventByMopEmployeeShiftField;
		
		private RadiantDocumentMoniesByMopEmployeeShift[] moniesByMopEmployeeShiftField;
		
		private RadiantDocumentTaxByEmployeeShift[] taxByEmployeeShiftField;
		
		private RadiantDocumentSalesByDestMin[] salesByDestMinField;
		
		private RadiantDocumentSalesByItemTran[] salesByItemTranField;
		
		private RadiantDocumentOperStatsByEmployeeShift[] operStatsByEmployeeShiftField;
		
		private RadiantDocumentLaborPunch[] laborPunchField;
		
		private RadiantDocumentCreditBatch[] creditBatchField;
		
		private RadiantDocumentCreditBatchDetail[] creditBatchDetailField;
		
		private RadiantDocumentNonResettableTotals[] nonResettableTotalsField;
		
		private string creationSourceField;
		
		private string creationTimestampField;
		
		private string nameField;
		
		private string versionField;
		
		[System.Xml.Serialization.XmlElementAttribute("SiteInformation", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentSiteInformation[] SiteInformation {
			get {
				return this.siteInformationField;
			}
			set {
				this.siteInformationField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("ActiveOperator", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentActiveOperator[] ActiveOperator {
			get {
				return this.activeOperatorField;
			}
			set {
				this.activeOperatorField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("CouponByEmployeeShift", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentCouponByEmployeeShift[] CouponByEmployeeShift {
			get {
				return this.couponByEmployeeShiftField;
			}
			set {
				this.couponByEmployeeShiftField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("DiscountByEmployeeShift", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentDiscountByEmployeeShift[] DiscountByEmployeeShift {
			get {
				return this.discountByEmployeeShiftField;
			}
			set {
				this.discountByEmployeeShiftField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("DrawerEventByMopEmployeeShift", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentDrawerEventByMopEmployeeShift[] DrawerEventByMopEmployeeShift {
			get {
				return this.drawerEventByMopEmployeeShiftField;
			}
			set {
				this.drawerEventByMopEmployeeShiftField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("MoniesByMopEmployeeShift", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentMoniesByMopEmployeeShift[] MoniesByMopEmployeeShift {
			get {
				return this.moniesByMopEmployeeShiftField;
			}
			set {
				this.moniesByMopEmployeeShiftField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("TaxByEmployeeShift", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentTaxByEmployeeShift[] TaxByEmployeeShift {
			get {
				return this.taxByEmployeeShiftField;
			}
			set {
				this.taxByEmployeeShiftField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("SalesByDestMin", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentSalesByDestMin[] SalesByDestMin {
			get {
				return this.salesByDestMinField;
			}
			set {
				this.salesByDestMinField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("SalesByItemTran", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentSalesByItemTran[] SalesByItemTran {
			get {
				return this.salesByItemTranField;
			}
			set {
				this.salesByItemTranField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("OperStatsByEmployeeShift", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentOperStatsByEmployeeShift[] OperStatsByEmployeeShift {
			get {
				return this.operStatsByEmployeeShiftField;
			}
			set {
				this.operStatsByEmployeeShiftField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("LaborPunch", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentLaborPunch[] LaborPunch {
			get {
				return this.laborPunchField;
			}
			set {
				this.laborPunchField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("CreditBatch", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentCreditBatch[] CreditBatch {
			get {
				return this.creditBatchField;
			}
			set {
				this.creditBatchField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("CreditBatchDetail", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentCreditBatchDetail[] CreditBatchDetail {
			get {
				return this.creditBatchDetailField;
			}
			set {
				this.creditBatchDetailField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute("NonResettableTotals", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public RadiantDocumentNonResettableTotals[] NonResettableTotals {
			get {
				return this.nonResettableTotalsField;
			}
			set {
				this.nonResettableTotalsField = value;
			}
		}
		
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string CreationSource {
			get {
				return this.creationSourceField;
			}
			set {
				this.creationSourceField = value;
			}
		}
		
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string CreationTimestamp {
			get {
				return this.creationTimestampField;
			}
			set {
				this.creationTimestampField = value;
			}
		}
		
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string Name {
			get {
				return this.nameField;
			}
			set {
				this.nameField = value;
			}
		}
		
		[System.Xml.Serialization.XmlAttributeAttribute()]
		public string Version {
			get {
				return this.versionField;
			}
			set {
				this.versionField = value;
			}
		}
	}
}
