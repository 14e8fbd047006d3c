namespace Brinofen.ARTS {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Xml.Serialization.XmlRootAttribute("Transaction")]
    public class POSLogTransaction {
        
        private object[] itemsField;
        
        private object[] items1Field;
        
        private string workstationIDField;
        
        private string tillIDField;
        
        private ulong sequenceNumberField;
        
        private object[] items2Field;
        
        private Items2ChoiceType[] items2ElementNameField;
        
        private OperatorCommonData[] operatorIDField;
        
        private string currencyCodeField;
        
        private string[] trailerTextField;
        
        private string vATRegistrationNumberField;
        
        private System.DateTime receiptDateTimeField;
        
        private bool receiptDateTimeFieldSpecified;
        
        private string receiptNumberField;
        
        private string[] receiptImageField;
        
        private string cODVoucherNumberField;
        
        private object[] items3Field;
        
        private string majorVersionField;
        
        private string minorVersionField;
        
        private string fixVersionField;
        
        private bool trainingModeFlagField;
        
        private bool offlineFlagField;
        
        private bool transactionModifiedFlagField;
        
        private bool eMVDebugFlagField;
        
        private bool vATReceiptFlagField;
        
        private bool cODFlagField;
        
        private string entryModeField;
        
        public POSLogTransaction() {
            this.majorVersionField = "3";
            this.minorVersionField = "0";
            this.fixVersionField = "0";
            this.trainingModeFlagField = false;
            this.offlineFlagField = false;
            this.transactionModifiedFlagField = false;
            this.eMVDebugFlagField = false;
            this.vATReceiptFlagField = false;
            this.cODFlagField = false;
            this.entryModeField = "Normal";
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("BusinessUnit", typeof(BusinessUnitComplexType))]
        [System.Xml.Serialization.XmlElementAttribute("RetailStoreID", typeof(string))]
        public object[] Items {
            get {
                return this.itemsField;
            }
            set {
                this.itemsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("OrganizationHierarchy", typeof(OrganizationHierarchyCommonData))]
        [System.Xml.Serialization.XmlElementAttribute("RevenueCenterID", typeof(string))]
        public object[] Items1 {
            get {
                return this.items1Field;
            }
            set {
                this.items1Field = value;
            }
        }
        
        /// <remarks/>
        public string WorkstationID {
            get {
                return this.workstationIDField;
            }
            set {
                this.workstationIDField = value;
            }
        }
        
        /// <remarks/>
        public string TillID {
            get {
                return this.tillIDField;
            }
            set {
                this.tillIDField = value;
            }
        }
        
        /// <remarks/>
        public ulong SequenceNumber {
            get {
                return this.sequenceNumberField;
            }
            set {
                this.sequenceNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("BeginDateTime", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("BusinessDayDate", typeof(System.DateTime), DataType="date")]
        [System.Xml.Serialization.XmlElementAttribute("EndDateTime", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("POSLogDateTime", typeof(POSLogTransactionPOSLogDateTime))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("Items2ElementName")]
        public object[] Items2 {
            get {
                return this.items2Field;
            }
            set {
                this.items2Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Items2ElementName")]
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public Items2ChoiceType[] Items2ElementName {
            get {
                return this.items2ElementNameField;
            }
            set {
                this.items2ElementNameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("OperatorID")]
        public OperatorCommonData[] OperatorID {
            get {
                return this.operatorIDField;
            }
            set {
                this.operatorIDField = value;
            }
        }
        
        /// <remarks/>
        public string CurrencyCode {
            get {
                return this.currencyCodeField;
            }
            set {
                this.currencyCodeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("Text", IsNullable=false)]
        public string[] TrailerText {
            get {
                return this.trailerTextField;
            }
            set {
                this.trailerTextField = value;
            }
        }

        /// <remarks/>
        public string VATRegistrationNumber {
            get {
                return this.vATRegistrationNumberField;
            }
            set {
                this.vATRegistrationNumberField = value;
            }
        }
        
        /// <remarks/>
        public System.DateTime ReceiptDateTime {
            get {
                return this.receiptDateTimeField;
            }
            set {
                this.receiptDateTimeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ReceiptDateTimeSpecified {
            get {
                return this.receiptDateTimeFieldSpecified;
            }
            set {
                this.receiptDateTimeFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string ReceiptNumber {
            get {
                return this.receiptNumberField;
            }
            set {
                this.receiptNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("ReceiptLine", IsNullable=false)]
        public string[] ReceiptImage {
            get {
                return this.receiptImageField;
            }
            set {
                this.receiptImageField = value;
            }
        }
        
        /// <remarks/>
        public string CODVoucherNumber {
            get {
                return this.cODVoucherNumberField;
            }
            set {
                this.cODVoucherNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        [System.Xml.Serialization.XmlElementAttribute("ControlTransaction", typeof(POSLogControlTransaction))]
        [System.Xml.Serialization.XmlElementAttribute("CustomerOrderTransaction", typeof(POSLogCustomerOrderTransaction))]
        [System.Xml.Serialization.XmlElementAttribute("FoodServiceTransaction", typeof(POSLogFoodServiceTransaction))]
        [System.Xml.Serialization.XmlElementAttribute("InventoryControlTransaction", typeof(POSLogInventoryControlTransaction))]
        [System.Xml.Serialization.XmlElementAttribute("RetailTransaction", typeof(POSLogRetailTransaction))]
        [System.Xml.Serialization.XmlElementAttribute("TenderControlTransaction", typeof(POSLogTenderControlTransaction))]
        public object[] Items3 {
            get {
                return this.items3Field;
            }
            set {
                this.items3Field = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string MajorVersion {
            get {
                return this.majorVersionField;
            }
            set {
                this.majorVersionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        [System.ComponentModel.DefaultValueAttribute("0")]
        public string MinorVersion {
            get {
                return this.minorVersionField;
            }
            set {
                this.minorVersionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        [System.ComponentModel.DefaultValueAttribute("0")]
        public string FixVersion {
            get {
                return this.fixVersionField;
            }
            set {
                this.fixVersionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute(false)]
        public bool TrainingModeFlag {
            get {
                return this.trainingModeFlagField;
            }
            set {
                this.trainingModeFlagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute(false)]
        public bool OfflineFlag {
            get {
                return this.offlineFlagField;
            }
            set {
                this.offlineFlagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute(false)]
        public bool TransactionModifiedFlag {
            get {
                return this.transactionModifiedFlagField;
            }
            set {
                this.transactionModifiedFlagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute(false)]
        public bool EMVDebugFlag {
            get {
                return this.eMVDebugFlagField;
            }
            set {
                this.eMVDebugFlagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute(false)]
        public bool VATReceiptFlag {
            get {
                return this.vATReceiptFlagField;
            }
            set {
                this.vATReceiptFlagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute(false)]
        public bool CODFlag {
            get {
                return this.cODFlagField;
            }
            set {
                this.cODFlagField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute("Normal")]
        public string EntryMode {
            get {
                return this.entryModeField;
            }
            set {
                this.entryModeField = value;
            }
        }
    }
}
