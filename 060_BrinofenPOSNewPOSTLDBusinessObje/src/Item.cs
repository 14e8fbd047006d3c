namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    using Brinofen.BusinessObjects.LiveLink;
    using Brinofen.Common.Serialization;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data.SqlTypes;
    using System.Diagnostics;
    using System.Linq;
    using System.Linq.Expressions;
    using System.Windows.Forms;
    using System.Xml;
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class Item
    {

        private ItemPromo[] promoField;

        private Item[] item1Field;

        private ItemPromotionApplied[] promotionAppliedField;

        private ItemOffers[] offersField;

        private TaxChain[] taxChainField;

        private ItemDiscounts discountsField;

        private bool upchargeIndicatorField;

        private bool upchargeIndicatorFieldSpecified;

        private ItemRewards rewardsField;

        private string codeField;

        private ItemType typeField;

        private string levelField;

        private string idField;

        private string displayOrderField;

        private string qtyField;

        private string qtyVoidedField;

        private string grillQtyField;

        private string grillModifierField;

        private string qtyPromoField;

        private bool chgAfterTotalField;

        private decimal bPPriceField;

        private decimal bPTaxField;

        private decimal bDPriceField;

        private decimal bDTaxField;

        private decimal totalPriceField;

        private string totalTaxField;

        private string categoryField;

        private string familyGroupField;

        private string actionField;

        private string dayPartField;

        private string descriptionField;

        private string departmentField;

        private string departmentClassField;

        private string departmentSubClassField;

        private decimal unitPriceField;

        private bool unitPriceFieldSpecified;

        private decimal unitTaxField;

        private bool unitTaxFieldSpecified;

        private string solvedChoiceField;

        private bool deliveryFeeField;

        private bool deliveryFeeFieldSpecified;

        public int SequenceNo { get; set; }

        public long? ParentItemId { get; set; }

        public Item ParentItem { get; set; }

        public decimal FixedBDPrice
        {
          get
          {
            decimal bdPrice = this.BDPrice;
            if (NewPOSTLDConfiguration.NewPOSTLDFixBDPriceForItemWithPromoApplied && this.BDPrice == this.totalPrice && this.PromotionApplied != null && this.PromotionApplied.Length == 1 && this.PromotionApplied[0].discountAmount > Decimal.Zero)
              bdPrice = this.PromotionApplied[0].originalPrice;
            return bdPrice;
          }
        }

        private decimal PollAmount
        {
          get
          {
            return (this.bPPriceField != Decimal.Zero ? this.bPPriceField : this.FixedBDPrice) * (this.VoidParentId.HasValue ? -1 : 1);
          }
        }

        private double PollCount
        {
          get
          {
            double result = 0.0;
            double.TryParse(this.qty, out result);
            return result * (this.VoidParentId.HasValue ? -1 : 1);
          }
        }

        public int? VoidParentId { get; set; }

        private decimal? ItemDiscount
        {
          get
          {
            var discountInItemPrice = this.bPPriceField != 0 ? this.BPPrice - this.FixedBDPrice : 0;
            var discountInMenuItemPrice = this.FixedBDPrice - this.totalPrice;
            return (discountInItemPrice + discountInMenuItemPrice) != 0 ? (discountInItemPrice + discountInMenuItemPrice)*(this.VoidParentId.HasValue ? 1 : -1) : (decimal?) null;
          }
        }

        private decimal ItemTax
        {
          get
          {
            return Convert.ToDecimal(this.totalTaxField, System.Globalization.CultureInfo.InvariantCulture);
          }
        }

        private int ApplyTax
        {
            get
            {
                if (ItemTax > 0)
                    return 1;

                return 0;
            }
        }

        private SqlXml AdditionalInfoXml
        {
          get
          {
            if (this.TaxChain == null || !this.TaxChain.Any())
              return (SqlXml) null;
            MxSalesItemAdditionalInfo businessObjects = new MxSalesItemAdditionalInfo();
            businessObjects.TaxRatePercentage = TaxChain.First<TaxChain>().rate;
            MxSalesItemAdditionalInfo obj = businessObjects;
            SqlXml sqlXml;
            using (XmlNodeReader xmlNodeReader = new XmlNodeReader((XmlNode) new SerializationHelper().SerializeToXmlDocument<MxSalesItemAdditionalInfo>(obj)))
              sqlXml = new SqlXml((XmlReader) xmlNodeReader);
            return sqlXml;
          }
        }

        public Decimal TaxRate
        {
            get
            {
                if (TaxChain == null  || !TaxChain.Any())
                    return 0.0M;

                return TaxChain.First().rate;
            }
        }

        public List<Item> GetAllChildLevelItems()
        {
          if (this.Item1 != null)
            return this.GetChildItems(this);
          return new List<Item>();
        }

        private List<Item> GetChildItems(Item item)
        {
          List<Item> itemList = new List<Item>();
          foreach (Item obj in item.Item1)
          {
            double result = 0.0;
            double.TryParse(obj.grillQty, out result);
            obj.ParentItem = item;

            if (string.Equals(obj.action, "CHOICE", StringComparison.InvariantCultureIgnoreCase) || result != 0)
              itemList.Add(obj);

            if (obj.Item1 != null)
              itemList.AddRange((IEnumerable<Item>)this.GetChildItems(obj));
          }
          return itemList;
        }

        public List<Sales> ToSalesMain(TldCheck checkInfo, bool isNonSalesItem)
        {
          decimal? itemDiscount = this.ItemDiscount.HasValue ? new Decimal?(this.ItemDiscount.GetValueOrDefault() * checkInfo.Multiplier) : new Decimal?();
          string recordSubType;
            
          if (isNonSalesItem)
              recordSubType = Sales.GetRecordType<ItemRecordSubType>(ItemRecordSubType.NonSalesItem);
          else
              recordSubType = string.Empty;

          int countMultiplier = checkInfo.Multiplier;

          if (checkInfo.IsPreviousDayTransaction && checkInfo.Multiplier == -1)
          {
              countMultiplier = NewPOSTLDConfiguration.NewPOSTLDRefundPreviousDaySalesItemMultiplyer == 0
                  ? 0
                  : checkInfo.Multiplier;
          }

          var offerInfo = string.Empty;

          if (Offers != null && Offers.Any())
          {
              offerInfo = string.Format("Offer:{0}{1}{2}{3}{4}{5}{6}", 
                Offers[0].offerId, 
                NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter,
                Offers[0].beforeOfferPrice, 
                NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter,
                Offers[0].discountAmount, 
                NewPOSTLDConfiguration.NewPOSTLDOtherInfoDelimiterCharacter,
                Offers[0].discountType);
          }

          List<Sales> list = new List<Sales>();
          long id = long.MinValue;
          string recordType = Sales.GetRecordType<SalesRecordType>(SalesRecordType.ItemSales);
          long transactionId = checkInfo.TransactionId;
          int entityId = checkInfo.EntityId;
          int registerId = checkInfo.RegisterId;
          string dayStartDate = checkInfo.PollDate;
          double salesCount = this.PollCount * countMultiplier;
          Decimal salesAmount = this.PollAmount * checkInfo.Multiplier;
          int clerkId = checkInfo.ClerkId;
          string clerkName = checkInfo.ClerkName;
          string customerId = string.Empty;
          int synced = 0;
          long pluCodeId = Convert.ToInt64(this.code);
          string pluCode = this.type.ToString();
          int sequenceNo = this.SequenceNo;
          int salesLevel = 0;
          int applyTax = this.ApplyTax;
          Decimal salesTax = this.ItemTax * checkInfo.Multiplier;
          string posTransactionTypeOverride = string.Empty;
          DateTime now = DateTime.Now;
          string offerDetails = offerInfo;
          long posTransactionId = checkInfo.POSTransactionId;
          int transactionVersion = checkInfo.TransactionVersion;
          string previousCheckNo = string.Empty;
          long? parentItemId = this.ParentItemId;
          long parentId = parentItemId.HasValue ? parentItemId.GetValueOrDefault() : int.MinValue;
          DateTime businessDay = checkInfo.BusinessDay;
          var salesItem = new Sales(id, 
              recordType, 
              transactionId, 
              recordSubType, 
              entityId, 
              registerId, 
              dayStartDate, 
              salesCount, 
              salesAmount, 
              clerkId, 
              clerkName, 
              customerId, 
              synced, 
              pluCodeId, 
              pluCode, 
              sequenceNo, 
              salesLevel, 
              applyTax, 
              salesTax, 
              posTransactionTypeOverride, 
              now, 
              offerDetails, 
              posTransactionId, 
              transactionVersion, 
              previousCheckNo, 
              parentId, 
              businessDay,
              itemDiscount);

          salesItem.AdditionalInfo = this.AdditionalInfoXml;

          list.Add(salesItem);
          return list;
        }

        [System.Xml.Serialization.XmlElementAttribute("Promo")]
        public ItemPromo[] Promo {
            get {
                return this.promoField;
            }
            set {
                this.promoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Item")]
        public Item[] Item1 {
            get {
                return this.item1Field;
            }
            set {
                this.item1Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("PromotionApplied")]
        public ItemPromotionApplied[] PromotionApplied {
            get {
                return this.promotionAppliedField;
            }
            set {
                this.promotionAppliedField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Offers")]
        public ItemOffers[] Offers {
            get {
                return this.offersField;
            }
            set {
                this.offersField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("TaxChain")]
        public TaxChain[] TaxChain {
            get {
                return this.taxChainField;
            }
            set {
                this.taxChainField = value;
            }
        }
        
        public ItemDiscounts discounts {
            get {
                return this.discountsField;
            }
            set {
                this.discountsField = value;
            }
        }
        
        public bool UpchargeIndicator {
            get {
                return this.upchargeIndicatorField;
            }
            set {
                this.upchargeIndicatorField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool UpchargeIndicatorSpecified {
            get {
                return this.upchargeIndicatorFieldSpecified;
            }
            set {
                this.upchargeIndicatorFieldSpecified = value;
            }
        }
        
        public ItemRewards Rewards {
            get {
                return this.rewardsField;
            }
            set {
                this.rewardsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string code {
            get {
                return this.codeField;
            }
            set {
                this.codeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public ItemType type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string level {
            get {
                return this.levelField;
            }
            set {
                this.levelField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string displayOrder {
            get {
                return this.displayOrderField;
            }
            set {
                this.displayOrderField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string qty {
            get {
                return this.qtyField;
            }
            set {
                this.qtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string qtyVoided {
            get {
                return this.qtyVoidedField;
            }
            set {
                this.qtyVoidedField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string grillQty {
            get {
                return this.grillQtyField;
            }
            set {
                this.grillQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string grillModifier {
            get {
                return this.grillModifierField;
            }
            set {
                this.grillModifierField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string qtyPromo {
            get {
                return this.qtyPromoField;
            }
            set {
                this.qtyPromoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool chgAfterTotal {
            get {
                return this.chgAfterTotalField;
            }
            set {
                this.chgAfterTotalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal BPPrice {
            get {
                return this.bPPriceField;
            }
            set {
                this.bPPriceField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal BPTax {
            get {
                return this.bPTaxField;
            }
            set {
                this.bPTaxField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal BDPrice {
            get {
                return this.bDPriceField;
            }
            set {
                this.bDPriceField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal BDTax {
            get {
                return this.bDTaxField;
            }
            set {
                this.bDTaxField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal totalPrice {
            get {
                return this.totalPriceField;
            }
            set {
                this.totalPriceField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string totalTax {
            get {
                return this.totalTaxField;
            }
            set {
                this.totalTaxField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string category {
            get {
                return this.categoryField;
            }
            set {
                this.categoryField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string familyGroup {
            get {
                return this.familyGroupField;
            }
            set {
                this.familyGroupField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string action {
            get {
                return this.actionField;
            }
            set {
                this.actionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string dayPart {
            get {
                return this.dayPartField;
            }
            set {
                this.dayPartField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string department {
            get {
                return this.departmentField;
            }
            set {
                this.departmentField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string departmentClass {
            get {
                return this.departmentClassField;
            }
            set {
                this.departmentClassField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string departmentSubClass {
            get {
                return this.departmentSubClassField;
            }
            set {
                this.departmentSubClassField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal unitPrice {
            get {
                return this.unitPriceField;
            }
            set {
                this.unitPriceField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool unitPriceSpecified {
            get {
                return this.unitPriceFieldSpecified;
            }
            set {
                this.unitPriceFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal unitTax {
            get {
                return this.unitTaxField;
            }
            set {
                this.unitTaxField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool unitTaxSpecified {
            get {
                return this.unitTaxFieldSpecified;
            }
            set {
                this.unitTaxFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string solvedChoice {
            get {
                return this.solvedChoiceField;
            }
            set {
                this.solvedChoiceField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool deliveryFee
        {
            get
            {
                return this.deliveryFeeField;
            }
            set
            {
                this.deliveryFeeField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool deliveryFeeSpecified
        {
            get
            {
                return this.deliveryFeeFieldSpecified;
            }
            set
            {
                this.deliveryFeeFieldSpecified = value;
            }
        }
    }
}
