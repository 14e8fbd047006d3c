using System;
using System.Xml.Serialization;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;

namespace Brinofen.POS.NAXML {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class TransactionLine {
        
        private object transactionLineStatusDescriptionField;
        
        private string transactionLineSequenceNumberField;
        
        private string[] storeHierarchyIDField;
        
        private string trayIDField;
        
        private object[] itemsField;
        
        private Brinofen.POS.NAXML.ComboItemListExtension[] extensionField;
        
        private System.Xml.XmlElement[] anyField;
        
        private transactionLineStatus statusField;

        private string approverIDField;

        /// <remarks/>
        public TransactionLine() {
            this.statusField = transactionLineStatus.normal;
        }
        
        /// <remarks/>
        public object TransactionLineStatusDescription {
            get {
                return this.transactionLineStatusDescriptionField;
            }
            set {
                this.transactionLineStatusDescriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string TransactionLineSequenceNumber {
            get {
                return this.transactionLineSequenceNumberField;
            }
            set {
                this.transactionLineSequenceNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("StoreHierarchyID")]
        public string[] StoreHierarchyID {
            get {
                return this.storeHierarchyIDField;
            }
            set {
                this.storeHierarchyIDField = value;
            }
        }
        
        /// <remarks/>
        public string TrayID {
            get {
                return this.trayIDField;
            }
            set {
                this.trayIDField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("CustomerID", typeof(CustomerID))]
        [System.Xml.Serialization.XmlElementAttribute("DiscountLine", typeof(DiscountLine))]
        [System.Xml.Serialization.XmlElementAttribute("FuelLine", typeof(FuelLine))]
        [System.Xml.Serialization.XmlElementAttribute("FuelPrepayLine", typeof(FuelPrepayLine))]
        [System.Xml.Serialization.XmlElementAttribute("ItemLine", typeof(ItemLine))]
        [System.Xml.Serialization.XmlElementAttribute("MerchandiseCodeLine", typeof(MerchandiseCodeLine))]
        [System.Xml.Serialization.XmlElementAttribute("MoneyOrderLine", typeof(MoneyOrderLine))]
        [System.Xml.Serialization.XmlElementAttribute("PromotionReward", typeof(PromotionReward))]
        [System.Xml.Serialization.XmlElementAttribute("PromotionTrigger", typeof(PromotionTrigger))]
        [System.Xml.Serialization.XmlElementAttribute("RoundingAmount", typeof(amount12))]
        [System.Xml.Serialization.XmlElementAttribute("TenderInfo", typeof(TenderInfo))]
        [System.Xml.Serialization.XmlElementAttribute("TransactionTax", typeof(TransactionTax))]
        [System.Xml.Serialization.XmlElementAttribute("WashCodeLine", typeof(WashCodeLine))]

        public object[] Items {
            get {
                return this.itemsField;
            }
            set {
                this.itemsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Extension")]
        public Brinofen.POS.NAXML.ComboItemListExtension[] Extension {
            get {
                return this.extensionField;
            }
            set {
                this.extensionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement[] Any {
            get {
                return this.anyField;
            }
            set {
                this.anyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [DefaultValue(transactionLineStatus.normal)]
        public transactionLineStatus status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string approverID {
            get {
                return this.approverIDField;
            }
            set {
                this.approverIDField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class DiscountLine {
        
        private Discount discountField;
        
        /// <remarks/>
        public Discount Discount {
            get {
                return this.discountField;
            }
            set {
                this.discountField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class Discount {
        
        private amount12 discountAmountField;
        
        private string discountReasonField;
        
        private TransactionTax[] transactionTaxField;
        
        /// <remarks/>
        public amount12 DiscountAmount {
            get {
                return this.discountAmountField;
            }
            set {
                this.discountAmountField = value;
            }
        }
        
        /// <remarks/>
        public string DiscountReason {
            get {
                return this.discountReasonField;
            }
            set {
                this.discountReasonField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("TransactionTax")]
        public TransactionTax[] TransactionTax {
            get {
                return this.transactionTaxField;
            }
            set {
                this.transactionTaxField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class TransactionTax {
        
        private TaxLevelID taxLevelIDField;
        
        private amount12 taxableSalesAmountField;
        
        private amount12 taxCollectedAmountField;
        
        private amount12 taxableSalesRefundedAmountField;
        
        private amount12 taxRefundedAmountField;
        
        private amount12 taxExemptSalesAmountField;
        
        private amount12 taxExemptAmountField;
        
        private amount12 taxExemptSalesRefundedAmountField;
        
        private string taxExemptReasonField;
        
        private amount12 taxForgivenSalesAmountField;
        
        private amount12 taxForgivenSalesRefundedAmountField;
        
        private amount12 taxForgivenAmountField;
        
        private string taxForgivenReasonField;

        /// <remarks/>
        public TaxLevelID TaxLevelID {
            get {
                return this.taxLevelIDField;
            }
            set {
                this.taxLevelIDField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxableSalesAmount {
            get {
                return this.taxableSalesAmountField;
            }
            set {
                this.taxableSalesAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxCollectedAmount {
            get {
                return this.taxCollectedAmountField;
            }
            set {
                this.taxCollectedAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxableSalesRefundedAmount {
            get {
                return this.taxableSalesRefundedAmountField;
            }
            set {
                this.taxableSalesRefundedAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxRefundedAmount {
            get {
                return this.taxRefundedAmountField;
            }
            set {
                this.taxRefundedAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxExemptSalesAmount {
            get {
                return this.taxExemptSalesAmountField;
            }
            set {
                this.taxExemptSalesAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxExemptAmount {
            get {
                return this.taxExemptAmountField;
            }
            set {
                this.taxExemptAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxExemptSalesRefundedAmount {
            get {
                return this.taxExemptSalesRefundedAmountField;
            }
            set {
                this.taxExemptSalesRefundedAmountField = value;
            }
        }
        
        /// <remarks/>
        public string TaxExemptReason {
            get {
                return this.taxExemptReasonField;
            }
            set {
                this.taxExemptReasonField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxForgivenSalesAmount {
            get {
                return this.taxForgivenSalesAmountField;
            }
            set {
                this.taxForgivenSalesAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxForgivenSalesRefundedAmount {
            get {
                return this.taxForgivenSalesRefundedAmountField;
            }
            set {
                this.taxForgivenSalesRefundedAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxForgivenAmount {
            get {
                return this.taxForgivenAmountField;
            }
            set {
                this.taxForgivenAmountField = value;
            }
        }
        
        /// <remarks/>
        public string TaxForgivenReason {
            get {
                return this.taxForgivenReasonField;
            }
            set {
                this.taxForgivenReasonField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class FuelLine {
        
        private string fuelGradeIDField;
        
        private string fuelPositionIDField;
        
        private string priceTierCodeField;
        
        private string timeTierCodeField;
        
        private string serviceLevelCodeField;
        
        private string descriptionField;
        
        private EntryMethod entryMethodField;
        
        private amount12 actualSalesPriceField;
        
        private string merchandiseCodeField;
        
        private Discount[] discountField;
        
        private Promotion[] promotionField;
        
        private amount12 regularSellPriceField;
        
        private PriceOverride priceOverrideField;
        
        private quantity12 salesQuantityField;
        
        private amount12 salesAmountField;
        
        private ItemTax[] itemTaxField;

        /// <remarks/>
        public string FuelGradeID {
            get {
                return this.fuelGradeIDField;
            }
            set {
                this.fuelGradeIDField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string FuelPositionID {
            get {
                return this.fuelPositionIDField;
            }
            set {
                this.fuelPositionIDField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string PriceTierCode {
            get {
                return this.priceTierCodeField;
            }
            set {
                this.priceTierCodeField = value;
            }
        }
        
        /// <remarks/>
        public string TimeTierCode {
            get {
                return this.timeTierCodeField;
            }
            set {
                this.timeTierCodeField = value;
            }
        }
        
        /// <remarks/>
        public string ServiceLevelCode {
            get {
                return this.serviceLevelCodeField;
            }
            set {
                this.serviceLevelCodeField = value;
            }
        }
        
        /// <remarks/>
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        public EntryMethod EntryMethod {
            get {
                return this.entryMethodField;
            }
            set {
                this.entryMethodField = value;
            }
        }
        
        /// <remarks/>
        public amount12 ActualSalesPrice {
            get {
                return this.actualSalesPriceField;
            }
            set {
                this.actualSalesPriceField = value;
            }
        }
        
        /// <remarks/>
        public string MerchandiseCode {
            get {
                return this.merchandiseCodeField;
            }
            set {
                this.merchandiseCodeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Discount")]
        public Discount[] Discount {
            get {
                return this.discountField;
            }
            set {
                this.discountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Promotion")]
        public Promotion[] Promotion {
            get {
                return this.promotionField;
            }
            set {
                this.promotionField = value;
            }
        }
        
        /// <remarks/>
        public amount12 RegularSellPrice {
            get {
                return this.regularSellPriceField;
            }
            set {
                this.regularSellPriceField = value;
            }
        }
        
        /// <remarks/>
        public PriceOverride PriceOverride {
            get {
                return this.priceOverrideField;
            }
            set {
                this.priceOverrideField = value;
            }
        }
        
        /// <remarks/>
        public quantity12 SalesQuantity {
            get {
                return this.salesQuantityField;
            }
            set {
                this.salesQuantityField = value;
            }
        }
        
        /// <remarks/>
        public amount12 SalesAmount {
            get {
                return this.salesAmountField;
            }
            set {
                this.salesAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ItemTax")]
        public ItemTax[] ItemTax {
            get {
                return this.itemTaxField;
            }
            set {
                this.itemTaxField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class ItemTax {
        
        private TaxLevelID taxLevelIDField;
        
        private amount12 taxCollectedAmountField;
        
        private amount12 taxExemptSalesAmountField;
        
        private amount12 taxExemptAmountField;
        
        private string taxExemptReasonField;
        
        private amount12 taxExemptSalesRefundedAmountField;
        
        private amount12 taxForgivenSalesAmountField;
        
        private amount12 taxForgivenAmountField;
        
        private string taxForgivenReasonField;
        
        private amount12 taxForgivenSalesRefundedAmountField;

        /// <remarks/>
        public TaxLevelID TaxLevelID {
            get {
                return this.taxLevelIDField;
            }
            set {
                this.taxLevelIDField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxCollectedAmount {
            get {
                return this.taxCollectedAmountField;
            }
            set {
                this.taxCollectedAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxExemptSalesAmount {
            get {
                return this.taxExemptSalesAmountField;
            }
            set {
                this.taxExemptSalesAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxExemptAmount {
            get {
                return this.taxExemptAmountField;
            }
            set {
                this.taxExemptAmountField = value;
            }
        }
        
        /// <remarks/>
        public string TaxExemptReason {
            get {
                return this.taxExemptReasonField;
            }
            set {
                this.taxExemptReasonField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxExemptSalesRefundedAmount {
            get {
                return this.taxExemptSalesRefundedAmountField;
            }
            set {
                this.taxExemptSalesRefundedAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxForgivenSalesAmount {
            get {
                return this.taxForgivenSalesAmountField;
            }
            set {
                this.taxForgivenSalesAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxForgivenAmount {
            get {
                return this.taxForgivenAmountField;
            }
            set {
                this.taxForgivenAmountField = value;
            }
        }
        
        /// <remarks/>
        public string TaxForgivenReason {
            get {
                return this.taxForgivenReasonField;
            }
            set {
                this.taxForgivenReasonField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TaxForgivenSalesRefundedAmount {
            get {
                return this.taxForgivenSalesRefundedAmountField;
            }
            set {
                this.taxForgivenSalesRefundedAmountField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class FuelPrepayLine {
        
        private string fuelPositionIDField;
        
        private string fuelGradeIDField;
        
        private string descriptionField;
        
        private string itemIDField;
        
        private string merchandiseCodeField;
        
        private amount12 salesAmountField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string FuelPositionID {
            get {
                return this.fuelPositionIDField;
            }
            set {
                this.fuelPositionIDField = value;
            }
        }
        
        /// <remarks/>
        public string FuelGradeID {
            get {
                return this.fuelGradeIDField;
            }
            set {
                this.fuelGradeIDField = value;
            }
        }
        
        /// <remarks/>
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        public string ItemID {
            get {
                return this.itemIDField;
            }
            set {
                this.itemIDField = value;
            }
        }
        
        /// <remarks/>
        public string MerchandiseCode {
            get {
                return this.merchandiseCodeField;
            }
            set {
                this.merchandiseCodeField = value;
            }
        }
        
        /// <remarks/>
        public amount12 SalesAmount {
            get {
                return this.salesAmountField;
            }
            set {
                this.salesAmountField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class ItemLine {
        
        private ItemCode itemCodeField;
        
        private SubItemLine[] subItemLineField;
        
        private string descriptionField;
        
        private string serialNumberField;
        
        private EntryMethod entryMethodField;
        
        private amount12 actualSalesPriceField;
        
        private amount12 unitCostPriceField;
        
        private string merchandiseCodeField;
        
        private sellUnit sellingUnitsField;
        
        private Discount[] discountField;
        
        private amount12 inventoryValuePriceField;
        
        private Promotion[] promotionField;
        
        private amount12 regularSellPriceField;
        
        private PriceOverride priceOverrideField;
        
        private quantity12 salesQuantityField;
        
        private amount12 salesAmountField;
        
        private ItemTax[] itemTaxField;
        
        private string itemTypeCodeField;
        
        private string itemTypeSubCodeField;
        
        private string tentIDField;
        
        private string salesRestrictCodeField;
        
        private SalesRestriction salesRestrictionField;
        
        private Part partField;
        
        private string preparationModField;
        
        private Condiment condimentField;
        
        private flagDefNo openPriceFlagField;
        
        private LinkCode linkCodeField;
        
        private RestrictedSalesDetail restrictedSalesDetailField;

        /// <remarks/>
        public ItemCode ItemCode {
            get {
                return this.itemCodeField;
            }
            set {
                this.itemCodeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("SubItemLine")]
        public SubItemLine[] SubItemLine {
            get {
                return this.subItemLineField;
            }
            set {
                this.subItemLineField = value;
            }
        }
        
        /// <remarks/>
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        public string SerialNumber {
            get {
                return this.serialNumberField;
            }
            set {
                this.serialNumberField = value;
            }
        }
        
        /// <remarks/>
        public EntryMethod EntryMethod {
            get {
                return this.entryMethodField;
            }
            set {
                this.entryMethodField = value;
            }
        }
        
        /// <remarks/>
        public amount12 ActualSalesPrice {
            get {
                return this.actualSalesPriceField;
            }
            set {
                this.actualSalesPriceField = value;
            }
        }
        
        /// <remarks/>
        public amount12 UnitCostPrice {
            get {
                return this.unitCostPriceField;
            }
            set {
                this.unitCostPriceField = value;
            }
        }
        
        /// <remarks/>
        public string MerchandiseCode {
            get {
                return this.merchandiseCodeField;
            }
            set {
                this.merchandiseCodeField = value;
            }
        }
        
        /// <remarks/>
        public sellUnit SellingUnits {
            get {
                return this.sellingUnitsField;
            }
            set {
                this.sellingUnitsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Discount")]
        public Discount[] Discount {
            get {
                return this.discountField;
            }
            set {
                this.discountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 InventoryValuePrice {
            get {
                return this.inventoryValuePriceField;
            }
            set {
                this.inventoryValuePriceField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Promotion")]
        public Promotion[] Promotion {
            get {
                return this.promotionField;
            }
            set {
                this.promotionField = value;
            }
        }
        
        /// <remarks/>
        public amount12 RegularSellPrice {
            get {
                return this.regularSellPriceField;
            }
            set {
                this.regularSellPriceField = value;
            }
        }
        
        /// <remarks/>
        public PriceOverride PriceOverride {
            get {
                return this.priceOverrideField;
            }
            set {
                this.priceOverrideField = value;
            }
        }
        
        /// <remarks/>
        public quantity12 SalesQuantity {
            get {
                return this.salesQuantityField;
            }
            set {
                this.salesQuantityField = value;
            }
        }
        
        /// <remarks/>
        public amount12 SalesAmount {
            get {
                return this.salesAmountField;
            }
            set {
                this.salesAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ItemTax")]
        public ItemTax[] ItemTax {
            get {
                return this.itemTaxField;
            }
            set {
                this.itemTaxField = value;
            }
        }
        
        /// <remarks/>
        public string ItemTypeCode {
            get {
                return this.itemTypeCodeField;
            }
            set {
                this.itemTypeCodeField = value;
            }
        }
        
        /// <remarks/>
        public string ItemTypeSubCode {
            get {
                return this.itemTypeSubCodeField;
            }
            set {
                this.itemTypeSubCodeField = value;
            }
        }
        
        /// <remarks/>
        public string TentID {
            get {
                return this.tentIDField;
            }
            set {
                this.tentIDField = value;
            }
        }
        
        /// <remarks/>
        public string SalesRestrictCode {
            get {
                return this.salesRestrictCodeField;
            }
            set {
                this.salesRestrictCodeField = value;
            }
        }
        
        /// <remarks/>
        public SalesRestriction SalesRestriction {
            get {
                return this.salesRestrictionField;
            }
            set {
                this.salesRestrictionField = value;
            }
        }
        
        /// <remarks/>
        public Part Part {
            get {
                return this.partField;
            }
            set {
                this.partField = value;
            }
        }
        
        /// <remarks/>
        public string PreparationMod {
            get {
                return this.preparationModField;
            }
            set {
                this.preparationModField = value;
            }
        }
        
        /// <remarks/>
        public Condiment Condiment {
            get {
                return this.condimentField;
            }
            set {
                this.condimentField = value;
            }
        }
        
        /// <remarks/>
        public flagDefNo OpenPriceFlag {
            get {
                return this.openPriceFlagField;
            }
            set {
                this.openPriceFlagField = value;
            }
        }
        
        /// <remarks/>
        public LinkCode LinkCode {
            get {
                return this.linkCodeField;
            }
            set {
                this.linkCodeField = value;
            }
        }
        
        /// <remarks/>
        public RestrictedSalesDetail RestrictedSalesDetail {
            get {
                return this.restrictedSalesDetailField;
            }
            set {
                this.restrictedSalesDetailField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class SubItemLine {
        
        private string subItemLineSequenceNumberField;
        
        private ComponentItem componentItemField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string SubItemLineSequenceNumber {
            get {
                return this.subItemLineSequenceNumberField;
            }
            set {
                this.subItemLineSequenceNumberField = value;
            }
        }
        
        /// <remarks/>
        public ComponentItem ComponentItem {
            get {
                return this.componentItemField;
            }
            set {
                this.componentItemField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class ComponentItem {
        
        private ItemCode itemCodeField;
        
        private ComponentItemID componentItemIDField;
        
        private string descriptionField;
        
        private string[] serialNumberField;
        
        private EntryMethod entryMethodField;
        
        private sellUnit sellingUnitsField;
        
        private string merchandiseCodeField;
        
        private amount12 actualSalesPriceField;
        
        private amount12 unitCostPriceField;
        
        private amount12 inventoryValuePriceField;
        
        private amount12 regularSellPriceField;
        
        private Discount discountField;
        
        private Promotion promotionField;
        
        private PriceOverride priceOverrideField;
        
        private amount12 salesAmountField;
        
        private quantity12 salesQuantityField;
        
        private string priceModDescriptionField;
        
        private ItemTax[] itemTaxField;
        
        private Part partField;
        
        private Condiment condimentField;
        
        private string preparationModField;

        /// <remarks/>
        public ItemCode ItemCode {
            get {
                return this.itemCodeField;
            }
            set {
                this.itemCodeField = value;
            }
        }
        
        /// <remarks/>
        public ComponentItemID ComponentItemID {
            get {
                return this.componentItemIDField;
            }
            set {
                this.componentItemIDField = value;
            }
        }
        
        /// <remarks/>
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("SerialNumber")]
        public string[] SerialNumber {
            get {
                return this.serialNumberField;
            }
            set {
                this.serialNumberField = value;
            }
        }
        
        /// <remarks/>
        public EntryMethod EntryMethod {
            get {
                return this.entryMethodField;
            }
            set {
                this.entryMethodField = value;
            }
        }
        
        /// <remarks/>
        public sellUnit SellingUnits {
            get {
                return this.sellingUnitsField;
            }
            set {
                this.sellingUnitsField = value;
            }
        }
        
        /// <remarks/>
        public string MerchandiseCode {
            get {
                return this.merchandiseCodeField;
            }
            set {
                this.merchandiseCodeField = value;
            }
        }
        
        /// <remarks/>
        public amount12 ActualSalesPrice {
            get {
                return this.actualSalesPriceField;
            }
            set {
                this.actualSalesPriceField = value;
            }
        }
        
        /// <remarks/>
        public amount12 UnitCostPrice {
            get {
                return this.unitCostPriceField;
            }
            set {
                this.unitCostPriceField = value;
            }
        }
        
        /// <remarks/>
        public amount12 InventoryValuePrice {
            get {
                return this.inventoryValuePriceField;
            }
            set {
                this.inventoryValuePriceField = value;
            }
        }
        
        /// <remarks/>
        public amount12 RegularSellPrice {
            get {
                return this.regularSellPriceField;
            }
            set {
                this.regularSellPriceField = value;
            }
        }
        
        /// <remarks/>
        public Discount Discount {
            get {
                return this.discountField;
            }
            set {
                this.discountField = value;
            }
        }
        
        /// <remarks/>
        public Promotion Promotion {
            get {
                return this.promotionField;
            }
            set {
                this.promotionField = value;
            }
        }
        
        /// <remarks/>
        public PriceOverride PriceOverride {
            get {
                return this.priceOverrideField;
            }
            set {
                this.priceOverrideField = value;
            }
        }
        
        /// <remarks/>
        public amount12 SalesAmount {
            get {
                return this.salesAmountField;
            }
            set {
                this.salesAmountField = value;
            }
        }
        
        /// <remarks/>
        public quantity12 SalesQuantity {
            get {
                return this.salesQuantityField;
            }
            set {
                this.salesQuantityField = value;
            }
        }
        
        /// <remarks/>
        public string PriceModDescription {
            get {
                return this.priceModDescriptionField;
            }
            set {
                this.priceModDescriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ItemTax")]
        public ItemTax[] ItemTax {
            get {
                return this.itemTaxField;
            }
            set {
                this.itemTaxField = value;
            }
        }
        
        /// <remarks/>
        public Part Part {
            get {
                return this.partField;
            }
            set {
                this.partField = value;
            }
        }
        
        /// <remarks/>
        public Condiment Condiment {
            get {
                return this.condimentField;
            }
            set {
                this.condimentField = value;
            }
        }
        
        /// <remarks/>
        public string PreparationMod {
            get {
                return this.preparationModField;
            }
            set {
                this.preparationModField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class Part {
        
        private string partDescriptionField;

        /// <remarks/>
        public string PartDescription {
            get {
                return this.partDescriptionField;
            }
            set {
                this.partDescriptionField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class Condiment {
        
        private CondimentID condimentIDField;
        
        private string condimentNameField;
        
        private quantity12 condimentQuantityField;
        
        private amount12 condimentSellPriceField;
        
        private object condimentSequenceNumberField;

        /// <remarks/>
        public CondimentID CondimentID {
            get {
                return this.condimentIDField;
            }
            set {
                this.condimentIDField = value;
            }
        }
        
        /// <remarks/>
        public string CondimentName {
            get {
                return this.condimentNameField;
            }
            set {
                this.condimentNameField = value;
            }
        }
        
        /// <remarks/>
        public quantity12 CondimentQuantity {
            get {
                return this.condimentQuantityField;
            }
            set {
                this.condimentQuantityField = value;
            }
        }
        
        /// <remarks/>
        public amount12 CondimentSellPrice {
            get {
                return this.condimentSellPriceField;
            }
            set {
                this.condimentSellPriceField = value;
            }
        }
        
        /// <remarks/>
        public object CondimentSequenceNumber {
            get {
                return this.condimentSequenceNumberField;
            }
            set {
                this.condimentSequenceNumberField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class MerchandiseCodeLine {
        
        private string merchandiseCodeField;
        
        private string descriptionField;
        
        private amount12 actualSalesPriceField;
        
        private Discount[] discountField;
        
        private Promotion[] promotionField;
        
        private amount12 regularSellPriceField;
        
        private quantity12 salesQuantityField;
        
        private amount12 salesAmountField;
        
        private string salesRestrictCodeField;
        
        private SalesRestriction salesRestrictionField;
        
        private ItemTax[] itemTaxField;
        
        private LinkCode linkCodeField;

        /// <remarks/>
        public string MerchandiseCode {
            get {
                return this.merchandiseCodeField;
            }
            set {
                this.merchandiseCodeField = value;
            }
        }
        
        /// <remarks/>
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        public amount12 ActualSalesPrice {
            get {
                return this.actualSalesPriceField;
            }
            set {
                this.actualSalesPriceField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Discount")]
        public Discount[] Discount {
            get {
                return this.discountField;
            }
            set {
                this.discountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Promotion")]
        public Promotion[] Promotion {
            get {
                return this.promotionField;
            }
            set {
                this.promotionField = value;
            }
        }
        
        /// <remarks/>
        public amount12 RegularSellPrice {
            get {
                return this.regularSellPriceField;
            }
            set {
                this.regularSellPriceField = value;
            }
        }
        
        /// <remarks/>
        public quantity12 SalesQuantity {
            get {
                return this.salesQuantityField;
            }
            set {
                this.salesQuantityField = value;
            }
        }
        
        /// <remarks/>
        public amount12 SalesAmount {
            get {
                return this.salesAmountField;
            }
            set {
                this.salesAmountField = value;
            }
        }
        
        /// <remarks/>
        public string SalesRestrictCode {
            get {
                return this.salesRestrictCodeField;
            }
            set {
                this.salesRestrictCodeField = value;
            }
        }
        
        /// <remarks/>
        public SalesRestriction SalesRestriction {
            get {
                return this.salesRestrictionField;
            }
            set {
                this.salesRestrictionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ItemTax")]
        public ItemTax[] ItemTax {
            get {
                return this.itemTaxField;
            }
            set {
                this.itemTaxField = value;
            }
        }
        
        /// <remarks/>
        public LinkCode LinkCode {
            get {
                return this.linkCodeField;
            }
            set {
                this.linkCodeField = value;
            }
        }
    }
}
