using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Radiant;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;
using System;
using System.Xml.Serialization;

namespace Brinofen.POS.RPOS.TranToEI
{
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
	
	public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTender {
		
		private string eventIdField;
		
		private string tenderIDField;
		
		private string amountField;
		
		private string currencyCodeField;
		
		private string currencyAmountField;
		
		private string changeFlagField;
		
		private string accountIDField;
		
		private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroup[] tenderDetailGroupField;

		private const string FieldSplit = ">><<";
		private string TenderName {
			get {
				LiveLinkMapping mappingByTransactionType = LiveLinkMappingService.GetMapping(MappingType.Tender.ToString(), this.TenderCode);
				if (mappingByTransactionType != null)
				{
					return mappingByTransactionType.Name;
				}

				LiveLinkMapping mapping = LiveLinkMappingService.GetMapping(MappingType.Tender.ToString(), this.TenderID);
				if (mapping != null)
				{
					return mapping.Name;
				}

				string result = this.TenderCode;
				foreach (string mapString in RPOSConfiguration.RPOSTenderMappings.Split(';'))
				{
					string[] tenderMap = mapString.Split('=');
					if (tenderMap.Length == 2 && string.Compare(TenderCode, tenderMap[1], StringComparison.OrdinalIgnoreCase) == 0)
					{
						result = tenderMap[0];
						break;
					}
				}
				return result;
			}
		}

		private string TenderCode
		{
			get
			{
				string result = this.TenderID;
				if (this.TenderDetailGroup != null)
				{
					foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroup detailGroup in this.TenderDetailGroup)
					{
						if (detailGroup.CreditDebit != null)
						{
							foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroupCreditDebit card in detailGroup.CreditDebit)
							{
								if (!string.IsNullOrEmpty(card.CardType))
								{
									result += "-" + card.CardType;
								}
							}
						}
					}
				}

				return result;
			}
		}

		public Sales GetDetail(Sales header, int orderSign)
		{
			if (decimal.Parse(this.Amount, System.Globalization.CultureInfo.InvariantCulture) == decimal.Zero)
			{
				return null;
			}

			string recordType;
			string recordSubType;
			string subTypeDesc;
			switch (int.Parse(this.EventId))
			{
				case (int) TransactionDetailType.TransactionCashTender:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CashTender);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionCashTender);
					break;
				case (int) TransactionDetailType.TransactionCheckTender:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.GenericTender);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionCheckTender);
					break;
				case (int) TransactionDetailType.TransactionDebitTender:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.GenericTender);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionDebitTender);
					break;
				case (int) TransactionDetailType.TransactionCreditTender:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.GenericTender);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionCreditTender);
					break;
				case (int) TransactionDetailType.TransactionChargeTender:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.GenericTender);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionChargeTender);
					break;
				case (int) TransactionDetailType.TransactionGiftCardTender:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.StoredValueCardSold);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionGiftCardTender);
					break;
				default:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = "Undefined";
					subTypeDesc = "Undefined Tender";
					break;
			}

			Sales s = new Sales(header)
			{
			    RecordType = recordType,
				RecordSubType = recordSubType,
				SubTypeDescription = subTypeDesc,
				PLUCode = this.TenderCode + FieldSplit + this.TenderName,
				PLUCodeID = long.Parse(this.TenderID),
				PollCount = orderSign,
				PollAmount = -Math.Round(decimal.Parse(this.Amount, System.Globalization.CultureInfo.InvariantCulture), 2) * orderSign,
				ApplyTax = 0,
				ItemTax = decimal.Zero,
				Flag = 0
			};
			return s;
		}

		public Sales GetDrawerEventDetail(Sales header, string transactionType)
		{
			if (decimal.Parse(this.Amount, System.Globalization.CultureInfo.InvariantCulture) == decimal.Zero)
			{
				return null;
			}

			string recordType;
			string recordSubType;
			string subTypeDesc;
			decimal amount = Math.Round(decimal.Parse(this.Amount, System.Globalization.CultureInfo.InvariantCulture), 2);
			switch (int.Parse(transactionType))
			{
				case (int) TransactionDetailType.LoanDrawerOutEvent:
				case (int) TransactionDetailType.PickupDrawerOutEvent:
				case (int) TransactionDetailType.TransferDrawerOutEvent:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PaidOut);
					subTypeDesc = recordSubType;
					if (int.Parse(transactionType) == (int) TransactionDetailType.TransferDrawerOutEvent)
					{
						amount = -Math.Abs(amount);
					}
					else
					{
						amount = Math.Abs(amount);
					}
					break;
				case (int) TransactionDetailType.LoanDrawerInEvent:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PaidIn);
					subTypeDesc = recordSubType;
					break;
				case (int) TransactionDetailType.PickupDrawerInEvent:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.LoanReceived);
					subTypeDesc = recordSubType;
					break;
				case (int) TransactionDetailType.PickupDrawerOverDropEvent:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CashOver);
					subTypeDesc = recordSubType;
					break;
				case (int) TransactionDetailType.PickupDrawerShortDropEvent:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CashShort);
					subTypeDesc = recordSubType;
					break;
				case (int) TransactionDetailType.TransferDrawerInEvent:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PaidIn);
					subTypeDesc = recordSubType;
					break;
				case (int) TransactionDetailType.TransferDrawerOverDropEvent:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransferredCashOver);
					subTypeDesc = recordSubType;
					break;
				default:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = "Undefined";
					subTypeDesc = "Undefined Drawer Event Tender";
					break;
			}

			Sales s = new Sales(header)
			{
    			RecordType = recordType,
				RecordSubType = recordSubType,
				SubTypeDescription = subTypeDesc,
				PLUCode = this.TenderCode + FieldSplit + this.TenderName,
				PLUCodeID = long.Parse(this.TenderID),
				PollCount = 1,
				PollAmount = amount,
				ApplyTax = 0,
				ItemTax = decimal.Zero,
				Flag = 0
			};
			return s;
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string EventId {
			get {
				return this.eventIdField;
			}
			set {
				this.eventIdField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string TenderID {
			get {
				return this.tenderIDField;
			}
			set {
				this.tenderIDField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string Amount {
			get {
				return this.amountField;
			}
			set {
				this.amountField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string CurrencyCode {
			get {
				return this.currencyCodeField;
			}
			set {
				this.currencyCodeField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string CurrencyAmount {
			get {
				return this.currencyAmountField;
			}
			set {
				this.currencyAmountField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string ChangeFlag {
			get {
				return this.changeFlagField;
			}
			set {
				this.changeFlagField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string AccountID {
			get {
				return this.accountIDField;
			}
			set {
				this.accountIDField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("TenderDetailGroup", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroup[] TenderDetailGroup {
			get {
				return this.tenderDetailGroupField;
			}
			set {
				this.tenderDetailGroupField = value;
			}
		}
	}
}
