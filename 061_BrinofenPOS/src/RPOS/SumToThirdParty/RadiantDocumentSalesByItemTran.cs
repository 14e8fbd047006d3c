namespace Brinofen.POS.RPOS.SumToThirdParty
{
	using System;
	using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	public class RadiantDocumentSalesByItemTran {
		
		private string businessDateField;
		
		private string salesItemIdField;
		
		private string externalIdField;
		
		private string salesItemDescriptionField;
		
		private string salesItemTypeField;
		
		private string destinationField;
		
		private string operatorIdField;
		
		private string operatorLastNameField;
		
		private string operatorFirstNameField;
		
		private string shiftIdField;
		
		private string transactionIdField;
		
		private string unitPriceAmtField;
		
		private string itemOrderTimeField;
		
		private string transactionTypeField;
		
		private string endTimeField;
		
		private string componentFlagField;
		
		private string itemGrossSoldQtyField;
		
		private string itemGrossSoldAmtField;
		
		private string itemReductionAmtField;
		
		private string refundItemQtyField;
		
		private string refundItemAmtField;
		
		private string itemRefundReductionAmtField;
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string BusinessDate {
			get {
				return this.businessDateField;
			}
			set {
				this.businessDateField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string SalesItemId {
			get {
				return this.salesItemIdField;
			}
			set {
				this.salesItemIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ExternalId {
			get {
				return this.externalIdField;
			}
			set {
				this.externalIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string SalesItemDescription {
			get {
				return this.salesItemDescriptionField;
			}
			set {
				this.salesItemDescriptionField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string SalesItemType {
			get {
				return this.salesItemTypeField;
			}
			set {
				this.salesItemTypeField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string Destination {
			get {
				return this.destinationField;
			}
			set {
				this.destinationField = value;
			}
		}
		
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
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ShiftId {
			get {
				return this.shiftIdField;
			}
			set {
				this.shiftIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string TransactionId {
			get {
				return this.transactionIdField;
			}
			set {
				this.transactionIdField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string UnitPriceAmt {
			get {
				return this.unitPriceAmtField;
			}
			set {
				this.unitPriceAmtField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ItemOrderTime {
			get {
				return this.itemOrderTimeField;
			}
			set {
				this.itemOrderTimeField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string TransactionType {
			get {
				return this.transactionTypeField;
			}
			set {
				this.transactionTypeField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string EndTime {
			get {
				return this.endTimeField;
			}
			set {
				this.endTimeField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ComponentFlag {
			get {
				return this.componentFlagField;
			}
			set {
				this.componentFlagField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ItemGrossSoldQty {
			get {
				return this.itemGrossSoldQtyField;
			}
			set {
				this.itemGrossSoldQtyField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ItemGrossSoldAmt {
			get {
				return this.itemGrossSoldAmtField;
			}
			set {
				this.itemGrossSoldAmtField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ItemReductionAmt {
			get {
				return this.itemReductionAmtField;
			}
			set {
				this.itemReductionAmtField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string RefundItemQty {
			get {
				return this.refundItemQtyField;
			}
			set {
				this.refundItemQtyField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string RefundItemAmt {
			get {
				return this.refundItemAmtField;
			}
			set {
				this.refundItemAmtField = value;
			}
		}
		
		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ItemRefundReductionAmt {
			get {
				return this.itemRefundReductionAmtField;
			}
			set {
				this.itemRefundReductionAmtField = value;
			}
		}
	}
}
