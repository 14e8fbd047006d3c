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

	public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionReward {
		
		private string promotionIDField;
		
		private string eventIDField;
		
		private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionRewardPromotionRewardGroupDiscount[] promotionRewardGroupField;

		private const string FieldSplit = ">><<";
		private decimal DiscountAmount
		{
			get
			{
				decimal discountAmount = new decimal();
				if (this.PromotionRewardGroup != null)
				{
					foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionRewardPromotionRewardGroupDiscount discount in this.PromotionRewardGroup)
					{
						discountAmount += decimal.Parse(discount.DiscountAmount, System.Globalization.CultureInfo.InvariantCulture);
					}
				}
				return discountAmount;
			}
		}

		private string PromoName
		{
			get
			{
				if (this.EventType == TransactionDetailType.TransactionCoupon ||
				    this.EventType == TransactionDetailType.ItemCoupon)
				{
					LiveLinkMapping mapping = LiveLinkMappingService.GetMapping(MappingType.Coupon.ToString(), this.PromotionID);
					if (mapping != null)
					{
						return mapping.Name;
					}
				}
				else
				{
					LiveLinkMapping mapping = LiveLinkMappingService.GetMapping(MappingType.Promo.ToString(), this.PromotionID);
					if (mapping != null)
					{
						return mapping.Name;
					}
				}

				string result = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType) (short) int.Parse(this.EventID)) + " " + this.PromotionID;
				foreach (string mapString in RPOSConfiguration.RPOSPromoMappings.Split(';'))
				{
					string[] promoMap = mapString.Split('=');
					if (promoMap.Length == 2 && string.Compare(PromotionID, promoMap[1], StringComparison.OrdinalIgnoreCase) == 0)
					{
						result = promoMap[0];
						break;
					}
				}
				return result;
			}
		}

		private TransactionDetailType EventType
		{
			get
			{
				try
				{
					return (TransactionDetailType) Enum.Parse(typeof(TransactionDetailType), this.EventID);
				}
				catch (Exception)
				{
					return TransactionDetailType.Undefined;
				}
			}
		}

		public Sales GetDetail(Sales header, int sequence, int orderSign)
		{
			if (this.DiscountAmount == decimal.Zero)
			{
				return null;
			}

			string recordType;
			string recordSubType;
			string subTypeDesc;
			switch (EventType)
			{
				case TransactionDetailType.TransactionDiscount:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.AmountOff);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionDiscount);
					break;
				case TransactionDetailType.ItemDiscount:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.AmountOff);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.ItemDiscount);
					break;
				case TransactionDetailType.ItemLoyaltyDiscount:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.AmountOff);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.ItemLoyaltyDiscount);
					break;
				case TransactionDetailType.TransactionCoupon:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.TransactionCoupon);
					break;
				case TransactionDetailType.ItemCoupon:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
					subTypeDesc = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.ItemCoupon);
					break;
				default:
					recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesDetail);
					recordSubType = "Undefined";
					subTypeDesc = "Undefined Item Event Type " + this.EventID;
					break;
			}

			Sales s = new Sales(header)
			{
			    RecordType = recordType,
				RecordSubType = recordSubType,
				SubTypeDescription = subTypeDesc,
				PLUCode = this.PromotionID + FieldSplit + this.PromoName,
				PLUCodeID = long.Parse(this.PromotionID),
				PollCount = orderSign,
				PollAmount = -Math.Round(this.DiscountAmount, 2) * orderSign,
				ApplyTax = 0,
				ItemTax = decimal.Zero,
				Flag = 0
			};
			return s;
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string PromotionID {
			get {
				return this.promotionIDField;
			}
			set {
				this.promotionIDField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public string EventID {
			get {
				return this.eventIDField;
			}
			set {
				this.eventIDField = value;
			}
		}

		[System.Xml.Serialization.XmlArrayAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
		[System.Xml.Serialization.XmlArrayItemAttribute("Discount", typeof(LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionRewardPromotionRewardGroupDiscount), Form=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable=false)]
		public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionRewardPromotionRewardGroupDiscount[] PromotionRewardGroup {
			get {
				return this.promotionRewardGroupField;
			}
			set {
				this.promotionRewardGroupField = value;
			}
		}
	}
}
