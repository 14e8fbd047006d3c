using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Radiant;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;
using System;
using System.Xml.Serialization;

namespace Brinofen.POS.RPOS.TranToEI
{
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[XmlTypeAttribute(AnonymousType=true)]

	public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTax {
		
		private string eventIdField;
		
		private string taxIDField;
		
		private string taxableAmountField;
		
		private string taxAmountField;
		
		private string authorityIDField;
		
		private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTaxTaxDetailGroupSalesTaxSalesTaxRelieved[] taxDetailGroupField;

		private string TaxName {
			get {
				LiveLinkMapping mapping = LiveLinkMappingService.GetMapping(MappingType.Tax.ToString(), this.TaxID);
				if (mapping != null)
				{
					return mapping.Name;
				}

				string result = "Tax " + this.TaxID;
				foreach (string mapString in RPOSConfiguration.RPOSTaxMappings.Split(';'))
				{
					string[] taxMap = mapString.Split('=');
					if (taxMap.Length == 2 && string.Compare(TaxID, taxMap[1], StringComparison.OrdinalIgnoreCase) == 0)
					{
						result = taxMap[0];
						break;
					}
				}
				return result;
			}
		}

		public Sales GetDetail(Sales header, int orderSign)
		{
			if (decimal.Parse(this.TaxAmount, System.Globalization.CultureInfo.InvariantCulture) == decimal.Zero)
			{
				return null;
			}

			string recordType;
			string recordSubType;
			string subTypeDesc;
			switch (int.Parse(this.EventId))
			{
				case (int) TransactionDetailType.TransactionSalesTax:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.StoreLevelSaleTax);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionSalesTax);
					break;
				case (int) TransactionDetailType.TransactionUTLTax:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.StoreLevelUTLTax);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionUTLTax);
					break;
				case (int) TransactionDetailType.TransactionCalculatedSalesTax:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.StoreLevelSaleTax);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionCalculatedSalesTax);
					break;
				default:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.StoreLevelSaleTax);
					subTypeDesc = "Undefined Tax Type";
					break;
			}

			Sales s = new Sales(header)
			{
				RecordType = recordType,
				RecordSubType = recordSubType,
				SubTypeDescription = subTypeDesc,
				PLUCode = this.TaxName,
				PLUCodeID = long.Parse(this.TaxID),
				PollCount = orderSign,
				PollAmount = Math.Round(decimal.Parse(this.TaxAmount, System.Globalization.CultureInfo.InvariantCulture), 2) * orderSign,
				ApplyTax = 0,
				ItemTax = decimal.Zero,
				Flag = 0
			};
			return s;
		}

		[XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string EventId {
			get {
				return this.eventIdField;
			}
			set {
				this.eventIdField = value;
			}
		}

		[XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string TaxID {
			get {
				return this.taxIDField;
			}
			set {
				this.taxIDField = value;
			}
		}

		[XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string TaxableAmount {
			get {
				return this.taxableAmountField;
			}
			set {
				this.taxableAmountField = value;
			}
		}

		[XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string TaxAmount {
			get {
				return this.taxAmountField;
			}
			set {
				this.taxAmountField = value;
			}
		}

		[XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string AuthorityID {
			get {
				return this.authorityIDField;
			}
			set {
				this.authorityIDField = value;
			}
		}

		[XmlArrayAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTaxTaxDetailGroupSalesTaxSalesTaxRelieved[] TaxDetailGroup {
			get {
				return this.taxDetailGroupField;
			}
			set {
				this.taxDetailGroupField = value;
			}
		}
	}
}
