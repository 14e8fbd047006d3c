namespace Brinofen.POS.RPOS.TranToEI {
    using Brinofen.BusinessObjects.LiveLink;
    using RENVATEC.Utilities;
    using Brinofen.Common.Domain;
    using Brinofen.Services.LiveLink;
    using Radiant = Brinofen.POS.Radiant;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItem {
        
        private string eventIdField;
        
        private string itemIDField;
        
        private string modifiedItemIDField;
        
        private string itemIDQualifierField;
        
        private string merchandiseHierarchyField;
        
        private string unitSalesPriceField;
        
        private string extendedAmountField;
        
        private string quantityField;
        
        private string extendedQuantityField;
        
        private string unitsField;
        
        private string itemTypeField;
        
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemPack[] packField;
        
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemItemActionPrice[] itemActionPriceField;
        
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemItemLink[] itemLinkField;
        
        private int LinkItemNumer
        {
            get
            {
                if ((this.ItemLink != null) 
                            && (this.ItemLink[0] != null))
                {
                    return int.Parse(this.ItemLink[0].TransactionDetailLineNumber);
                }
                return 0;
            }
        }
        private Radiant.ItemType Type
        {
            get
            {
                try
                {
                    return ((Radiant.ItemType)(System.Enum.Parse(typeof(Radiant.ItemType), this.ItemType)));
                }
                catch (System.Exception)
                {
                    return Radiant.ItemType.ITEM_TYPE_UNDEFINED;
                }
            }
        }
        private Radiant.TransactionDetailType EventType
        {
            get
            {
                try
                {
                    return ((Radiant.TransactionDetailType)(System.Enum.Parse(typeof(Radiant.TransactionDetailType), this.EventId)));
                }
                catch (System.Exception)
                {
                    return Radiant.TransactionDetailType.Undefined;
                }
            }
        }
        
        public Sales GetDetail(Sales header, int sequence, int orderSign)
        {
            string recordType;
            string recordSubType;
            string eventDesc;
            switch (this.EventType)
            {
                case Brinofen.POS.Radiant.TransactionDetailType.Combo:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Sale);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.MenuItem);
                    eventDesc = EnumUtils<Radiant.TransactionDetailType>.GetClassName(Radiant.TransactionDetailType.Combo);
                    break;
                case Brinofen.POS.Radiant.TransactionDetailType.Item:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Sale);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.SimpleItem);
                    eventDesc = EnumUtils<Radiant.TransactionDetailType>.GetClassName(Radiant.TransactionDetailType.Item);
                    break;
                case Brinofen.POS.Radiant.TransactionDetailType.Condiment:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ModTransaction);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.Condiment);
                    eventDesc = EnumUtils<Radiant.TransactionDetailType>.GetClassName(Radiant.TransactionDetailType.Condiment);
                    break;
                case Brinofen.POS.Radiant.TransactionDetailType.FlavorItem:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ModTransaction);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.ModGroup);
                    eventDesc = EnumUtils<Radiant.TransactionDetailType>.GetClassName(Radiant.TransactionDetailType.FlavorItem);
                    break;
                case Brinofen.POS.Radiant.TransactionDetailType.TextItem:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Sale);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.TextItem);
                    eventDesc = EnumUtils<Radiant.TransactionDetailType>.GetClassName(Radiant.TransactionDetailType.TextItem);
                    break;
                case Brinofen.POS.Radiant.TransactionDetailType.ContainerDeposit:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Sale);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.Container);
                    eventDesc = EnumUtils<Radiant.TransactionDetailType>.GetClassName(Radiant.TransactionDetailType.ContainerDeposit);
                    break;
                default:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Sale);
                    recordSubType = "Undefined";
                    eventDesc = "Undefined Item Event Type " + this.EventId;
                    break;
            }
            if ((   (Type == Radiant.ItemType.ITEM_TYPE_STORED_VALUE_CARD)
                || (Type == Radiant.ItemType.ITEM_TYPE_STORED_VALUE_CARD_RELOAD)
                || (Type == Radiant.ItemType.ITEM_TYPE_SMART_CARD_ADD_VALUE)
                || (Type == Radiant.ItemType.ITEM_TYPE_SMART_CARD_RVALUE)
                || (Type == Radiant.ItemType.ITEM_TYPE_GIFT_CERTIFICATE)))
            {
                recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.UNV);
            }
            LiveLinkMapping itemCategory = LiveLinkMappingService.GetMapping(MappingType.ItemCategory.ToString(), this.ModifiedItemID);
            return (new Sales(header) {
                RecordType = recordType,
                RecordSubType = recordSubType,
                SubTypeDescription = ((itemCategory != null) ? itemCategory.Name : eventDesc + " ItemType " + this.ItemType),
                PLUCode = this.ItemID,
                PLUCodeID = long.Parse(this.ModifiedItemID, System.Globalization.CultureInfo.InvariantCulture),
                PollCount = (double.Parse(this.ExtendedQuantity, System.Globalization.CultureInfo.InvariantCulture)* orderSign),
                PollAmount = (System.Math.Round(decimal.Parse(this.ExtendedAmount, System.Globalization.CultureInfo.InvariantCulture), 2) * orderSign),
                ApplyTax = 0,
                ItemTax = decimal.Zero,
                Flag = 0,
                ItemNumber = sequence,
                ParentItemNumber = this.LinkItemNumer
            });
        }
        
        public Sales GetCancelDetail(Sales header, int sequence, int orderSign, string cancelFlag)
        {
            return (new Sales(GetDetail(header, sequence, orderSign)) {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Void),
                RecordSubType = cancelFlag,
            });
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EventId {
            get {
                return this.eventIdField;
            }
            set {
                this.eventIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemID {
            get {
                return this.itemIDField;
            }
            set {
                this.itemIDField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ModifiedItemID {
            get {
                return this.modifiedItemIDField;
            }
            set {
                this.modifiedItemIDField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemIDQualifier {
            get {
                return this.itemIDQualifierField;
            }
            set {
                this.itemIDQualifierField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MerchandiseHierarchy {
            get {
                return this.merchandiseHierarchyField;
            }
            set {
                this.merchandiseHierarchyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string UnitSalesPrice {
            get {
                return this.unitSalesPriceField;
            }
            set {
                this.unitSalesPriceField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExtendedAmount {
            get {
                return this.extendedAmountField;
            }
            set {
                this.extendedAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Quantity {
            get {
                return this.quantityField;
            }
            set {
                this.quantityField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExtendedQuantity {
            get {
                return this.extendedQuantityField;
            }
            set {
                this.extendedQuantityField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Units {
            get {
                return this.unitsField;
            }
            set {
                this.unitsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemType {
            get {
                return this.itemTypeField;
            }
            set {
                this.itemTypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Pack", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemPack[] Pack {
            get {
                return this.packField;
            }
            set {
                this.packField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ItemActionPrice", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemItemActionPrice[] ItemActionPrice {
            get {
                return this.itemActionPriceField;
            }
            set {
                this.itemActionPriceField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ItemLink", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemItemLink[] ItemLink {
            get {
                return this.itemLinkField;
            }
            set {
                this.itemLinkField = value;
            }
        }
    }
}
