using System.Xml.Serialization;

namespace Brinofen.ARTS
{
/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
[System.SerializableAttribute()]
[System.Diagnostics.DebuggerStepThroughAttribute()]
[System.ComponentModel.DesignerCategoryAttribute("code")]
[XmlInclude(typeof(RetailTransactionPreviousCustomerOrder))]
[XmlInclude(typeof(StoredValueFundType))]
[XmlInclude(typeof(POSLogTCStoredValueFund))]
[XmlInclude(typeof(RetailTransactionRainCheck))]
[XmlInclude(typeof(RetailTransactionReturn))]
[XmlInclude(typeof(RetailTransactionSaleForPickup))]
[XmlInclude(typeof(RetailTransactionSaleForDelivery))]
[XmlInclude(typeof(RetailTransactionSale))]
[XmlInclude(typeof(ItemType))]
[System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
public class RetailTransactionItem
{
    private object[] itemsField;

    private string[] ePCField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("ItemID", typeof(RetailTransactionItemItemID))]
    [System.Xml.Serialization.XmlElementAttribute("MerchandiseHierarchy", typeof(MerchandiseHierarchyCommonData))]
    [System.Xml.Serialization.XmlElementAttribute("POSIdentity", typeof(RetailTransactionPOSIdentity))]
    [System.Xml.Serialization.XmlElementAttribute("SpecialOrderNumber", typeof(string))]
    public object[] Items
    {
        get
        {
            return this.itemsField;
        }
        set
        {
            this.itemsField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("EPC")]
    public string[] EPC
    {
        get
        {
            return this.ePCField;
        }
        set
        {
            this.ePCField = value;
        }
    }

    private string orderItemStatusField;

    /// <remarks/>
    public string OrderItemStatus
    {
        get
        {
            return this.orderItemStatusField;
        }
        set
        {
            this.orderItemStatusField = value;
        }
    }

    private bool itemNotOnFileFlagField;

    private bool itemNotOnFileFlagFieldSpecified;

    /// <remarks/>
    public bool ItemNotOnFileFlag
    {
        get
        {
            return this.itemNotOnFileFlagField;
        }
        set
        {
            this.itemNotOnFileFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool ItemNotOnFileFlagSpecified
    {
        get
        {
            return this.itemNotOnFileFlagFieldSpecified;
        }
        set
        {
            this.itemNotOnFileFlagFieldSpecified = value;
        }
    }

    private string descriptionField;

    /// <remarks/>
    public string Description
    {
        get
        {
            return this.descriptionField;
        }
        set
        {
            this.descriptionField = value;
        }
    }

    private bool taxIncludedInPriceFlagField;

    private bool taxIncludedInPriceFlagFieldSpecified;

    /// <remarks/>
    public bool TaxIncludedInPriceFlag
    {
        get
        {
            return this.taxIncludedInPriceFlagField;
        }
        set
        {
            this.taxIncludedInPriceFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool TaxIncludedInPriceFlagSpecified
    {
        get
        {
            return this.taxIncludedInPriceFlagFieldSpecified;
        }
        set
        {
            this.taxIncludedInPriceFlagFieldSpecified = value;
        }
    }

    private UnitPriceCommonData unitCostPriceField;

    /// <remarks/>
    public UnitPriceCommonData UnitCostPrice
    {
        get
        {
            return this.unitCostPriceField;
        }
        set
        {
            this.unitCostPriceField = value;
        }
    }

    private UnitPriceCommonData unitListPriceField;

    /// <remarks/>
    public UnitPriceCommonData UnitListPrice
    {
        get
        {
            return this.unitListPriceField;
        }
        set
        {
            this.unitListPriceField = value;
        }
    }

    private UnitPriceCommonData regularSalesUnitPriceField;

    /// <remarks/>
    public UnitPriceCommonData RegularSalesUnitPrice
    {
        get
        {
            return this.regularSalesUnitPriceField;
        }
        set
        {
            this.regularSalesUnitPriceField = value;
        }
    }

    private UnitPriceCommonData inventoryValuePriceField;

    /// <remarks/>
    public UnitPriceCommonData InventoryValuePrice
    {
        get
        {
            return this.inventoryValuePriceField;
        }
        set
        {
            this.inventoryValuePriceField = value;
        }
    }

    private ActualSalesUnitPriceType actualSalesUnitPriceField;

    /// <remarks/>
    public ActualSalesUnitPriceType ActualSalesUnitPrice
    {
        get
        {
            return this.actualSalesUnitPriceField;
        }
        set
        {
            this.actualSalesUnitPriceField = value;
        }
    }

    private ExtendedAmountType extendedAmountField;

    /// <remarks/>
    public ExtendedAmountType ExtendedAmount
    {
        get
        {
            return this.extendedAmountField;
        }
        set
        {
            this.extendedAmountField = value;
        }
    }

    private AmountCommonData discountAmountField;

    /// <remarks/>
    public AmountCommonData DiscountAmount
    {
        get
        {
            return this.discountAmountField;
        }
        set
        {
            this.discountAmountField = value;
        }
    }

    private AmountCommonData extendedDiscountAmountField;

    /// <remarks/>
    public AmountCommonData ExtendedDiscountAmount
    {
        get
        {
            return this.extendedDiscountAmountField;
        }
        set
        {
            this.extendedDiscountAmountField = value;
        }
    }

    private QuantityCommonData quantityField;

    /// <remarks/>
    public QuantityCommonData Quantity
    {
        get
        {
            return this.quantityField;
        }
        set
        {
            this.quantityField = value;
        }
    }

    private StoreStructure sellingLocationField;

    /// <remarks/>
    public StoreStructure SellingLocation
    {
        get
        {
            return this.sellingLocationField;
        }
        set
        {
            this.sellingLocationField = value;
        }
    }

    private RetailTransactionAssociate[] associateField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Associate")]
    public RetailTransactionAssociate[] Associate
    {
        get
        {
            return this.associateField;
        }
        set
        {
            this.associateField = value;
        }
    }

    private RetailPriceModifierType[] retailPriceModifierField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("RetailPriceModifier")]
    public RetailPriceModifierType[] RetailPriceModifier
    {
        get
        {
            return this.retailPriceModifierField;
        }
        set
        {
            this.retailPriceModifierField = value;
        }
    }

    private RetailTransactionModification[] modificationField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Modification")]
    public RetailTransactionModification[] Modification
    {
        get
        {
            return this.modificationField;
        }
        set
        {
            this.modificationField = value;
        }
    }

    private ItemTaxType[] taxField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Tax")]
    public ItemTaxType[] Tax
    {
        get
        {
            return this.taxField;
        }
        set
        {
            this.taxField = value;
        }
    }

    private string[] serialNumberField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("SerialNumber")]
    public string[] SerialNumber
    {
        get
        {
            return this.serialNumberField;
        }
        set
        {
            this.serialNumberField = value;
        }
    }

    private POSLogTransactionLink transactionLinkField;

    /// <remarks/>
    public POSLogTransactionLink TransactionLink
    {
        get
        {
            return this.transactionLinkField;
        }
        set
        {
            this.transactionLinkField = value;
        }
    }

    private ulong[] itemLinkField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("ItemLink")]
    public ulong[] ItemLink
    {
        get
        {
            return this.itemLinkField;
        }
        set
        {
            this.itemLinkField = value;
        }
    }

    private AmountCommonData roundingField;

    /// <remarks/>
    public AmountCommonData Rounding
    {
        get
        {
            return this.roundingField;
        }
        set
        {
            this.roundingField = value;
        }
    }

    private ItemType[] itemField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Item")]
    public ItemType[] Item
    {
        get
        {
            return this.itemField;
        }
        set
        {
            this.itemField = value;
        }
    }

    private RetailTransactionKit kitField;

    /// <remarks/>
    public RetailTransactionKit Kit
    {
        get
        {
            return this.kitField;
        }
        set
        {
            this.kitField = value;
        }
    }

    private RetailTransactionKit[] comboField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Combo")]
    public RetailTransactionKit[] Combo
    {
        get
        {
            return this.comboField;
        }
        set
        {
            this.comboField = value;
        }
    }

    private DivisionType[] divisionField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Division")]
    public DivisionType[] Division
    {
        get
        {
            return this.divisionField;
        }
        set
        {
            this.divisionField = value;
        }
    }

    private RetailTransactionFoodservice hospitalityField;

    /// <remarks/>
    public RetailTransactionFoodservice Hospitality
    {
        get
        {
            return this.hospitalityField;
        }
        set
        {
            this.hospitalityField = value;
        }
    }

    private RetailTransactionFoodservice foodserviceField;

    /// <remarks/>
    public RetailTransactionFoodservice Foodservice
    {
        get
        {
            return this.foodserviceField;
        }
        set
        {
            this.foodserviceField = value;
        }
    }

    private string registryIDField;

    /// <remarks/>
    public string RegistryID
    {
        get
        {
            return this.registryIDField;
        }
        set
        {
            this.registryIDField = value;
        }
    }

    private bool giftReceiptFlagField;

    private bool giftReceiptFlagFieldSpecified;

    /// <remarks/>
    public bool GiftReceiptFlag
    {
        get
        {
            return this.giftReceiptFlagField;
        }
        set
        {
            this.giftReceiptFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool GiftReceiptFlagSpecified
    {
        get
        {
            return this.giftReceiptFlagFieldSpecified;
        }
        set
        {
            this.giftReceiptFlagFieldSpecified = value;
        }
    }

    private RetailTransactionItemLoyaltyAccount loyaltyAccountField;

    /// <remarks/>
    public RetailTransactionItemLoyaltyAccount LoyaltyAccount
    {
        get
        {
            return this.loyaltyAccountField;
        }
        set
        {
            this.loyaltyAccountField = value;
        }
    }

    private RetailTransactionItemServicePointID servicePointIDField;

    /// <remarks/>
    public RetailTransactionItemServicePointID ServicePointID
    {
        get
        {
            return this.servicePointIDField;
        }
        set
        {
            this.servicePointIDField = value;
        }
    }

    private string itemTypeField;

    private string itemSubTypeField;

    private bool equivalentItemFlagField;

    private bool suggestedFlagField;

    private string suggestedSourceField;

    public RetailTransactionItem()
    {
        this.itemTypeField = "Stock";
        this.equivalentItemFlagField = false;
        this.suggestedFlagField = false;
        this.suggestedSourceField = "None";
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute("Stock")]
    public string ItemType
    {
        get
        {
            return this.itemTypeField;
        }
        set
        {
            this.itemTypeField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    public string ItemSubType
    {
        get
        {
            return this.itemSubTypeField;
        }
        set
        {
            this.itemSubTypeField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute(false)]
    public bool EquivalentItemFlag
    {
        get
        {
            return this.equivalentItemFlagField;
        }
        set
        {
            this.equivalentItemFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute(false)]
    public bool SuggestedFlag
    {
        get
        {
            return this.suggestedFlagField;
        }
        set
        {
            this.suggestedFlagField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute()]
    [System.ComponentModel.DefaultValueAttribute("None")]
    public string SuggestedSource
    {
        get
        {
            return this.suggestedSourceField;
        }
        set
        {
            this.suggestedSourceField = value;
        }
    }

    private System.Xml.XmlAttribute[] anyAttrField;

    /// <remarks/>
    [System.Xml.Serialization.XmlAnyAttributeAttribute()]
    public System.Xml.XmlAttribute[] AnyAttr
    {
        get
        {
            return this.anyAttrField;
        }
        set
        {
            this.anyAttrField = value;
        }
    }

    public bool IsCancel { get; set; }
}
}
