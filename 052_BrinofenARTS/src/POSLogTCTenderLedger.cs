namespace Brinofen.ARTS {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogTCTenderLedger {
        
        private POSLogTCTenderLedgerTotals beginningField;
        
        private POSLogTCTenderLedgerTotals salesField;
        
        private POSLogTCTenderLedgerTotals returnsField;
        
        private POSLogTCTenderLedgerTotals paidInField;
        
        private POSLogTCTenderLedgerTotals paidOutField;
        
        private POSLogTCTenderLedgerTotals loanField;
        
        private POSLogTCTenderLedgerTotals pickupField;
        
        private POSLogTCTenderLedgerTotals depositField;
        
        private POSLogTCTenderLedgerTotals endingField;
        
        private POSLogTCTenderLedgerTotals itemField;
        
        private ItemChoiceType itemElementNameField;
        
        private System.Xml.XmlElement[] anyField;
        
        private string ledgerTypeField;
        
        public POSLogTCTenderLedger() {
            this.ledgerTypeField = "Actual";
        }
        
        public POSLogTCTenderLedgerTotals Beginning {
            get {
                return this.beginningField;
            }
            set {
                this.beginningField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals Sales {
            get {
                return this.salesField;
            }
            set {
                this.salesField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals Returns {
            get {
                return this.returnsField;
            }
            set {
                this.returnsField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals PaidIn {
            get {
                return this.paidInField;
            }
            set {
                this.paidInField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals PaidOut {
            get {
                return this.paidOutField;
            }
            set {
                this.paidOutField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals Loan {
            get {
                return this.loanField;
            }
            set {
                this.loanField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals Pickup {
            get {
                return this.pickupField;
            }
            set {
                this.pickupField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals Deposit {
            get {
                return this.depositField;
            }
            set {
                this.depositField = value;
            }
        }
        
        public POSLogTCTenderLedgerTotals Ending {
            get {
                return this.endingField;
            }
            set {
                this.endingField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Over", typeof(POSLogTCTenderLedgerTotals))]
        [System.Xml.Serialization.XmlElementAttribute("Short", typeof(POSLogTCTenderLedgerTotals))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public POSLogTCTenderLedgerTotals Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName {
            get {
                return this.itemElementNameField;
            }
            set {
                this.itemElementNameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement[] Any {
            get {
                return this.anyField;
            }
            set {
                this.anyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute("Actual")]
        public string LedgerType {
            get {
                return this.ledgerTypeField;
            }
            set {
                this.ledgerTypeField = value;
            }
        }
    }
}
