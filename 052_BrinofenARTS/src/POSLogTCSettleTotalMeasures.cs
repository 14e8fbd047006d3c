namespace Brinofen.ARTS {
    using System.Xml.Serialization;


    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogTCSettleTotalMeasures {
        
        private string saleLineItemCountField;
        
        private string noSaleTransactionCountField;
        
        private string lineItemOverrideCountField;
        
        private string weightedLineItemCountField;
        
        private string lineItemKeyedCountField;
        
        private decimal lineItemKeyedPercentageField;
        
        private bool lineItemKeyedPercentageFieldSpecified;
        
        private string lineItemScannedCountField;
        
        private decimal lineItemScannedPercentageField;
        
        private bool lineItemScannedPercentageFieldSpecified;
        
        private string lineItemOpenDepartmentCountField;
        
        private decimal lineItemOpenDepartmentPercentageField;
        
        private bool lineItemOpenDepartmentPercentageFieldSpecified;
        
        private decimal ringTimeField;
        
        private bool ringTimeFieldSpecified;
        
        private decimal idleTimeField;
        
        private bool idleTimeFieldSpecified;
        
        private decimal lockTimeField;
        
        private bool lockTimeFieldSpecified;
        
        private decimal tenderTimeField;
        
        private bool tenderTimeFieldSpecified;
        
        private System.Xml.XmlElement[] anyField;
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string SaleLineItemCount {
            get {
                return this.saleLineItemCountField;
            }
            set {
                this.saleLineItemCountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string NoSaleTransactionCount {
            get {
                return this.noSaleTransactionCountField;
            }
            set {
                this.noSaleTransactionCountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string LineItemOverrideCount {
            get {
                return this.lineItemOverrideCountField;
            }
            set {
                this.lineItemOverrideCountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string WeightedLineItemCount {
            get {
                return this.weightedLineItemCountField;
            }
            set {
                this.weightedLineItemCountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string LineItemKeyedCount {
            get {
                return this.lineItemKeyedCountField;
            }
            set {
                this.lineItemKeyedCountField = value;
            }
        }
        
        public decimal LineItemKeyedPercentage {
            get {
                return this.lineItemKeyedPercentageField;
            }
            set {
                this.lineItemKeyedPercentageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LineItemKeyedPercentageSpecified {
            get {
                return this.lineItemKeyedPercentageFieldSpecified;
            }
            set {
                this.lineItemKeyedPercentageFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string LineItemScannedCount {
            get {
                return this.lineItemScannedCountField;
            }
            set {
                this.lineItemScannedCountField = value;
            }
        }
        
        public decimal LineItemScannedPercentage {
            get {
                return this.lineItemScannedPercentageField;
            }
            set {
                this.lineItemScannedPercentageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LineItemScannedPercentageSpecified {
            get {
                return this.lineItemScannedPercentageFieldSpecified;
            }
            set {
                this.lineItemScannedPercentageFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string LineItemOpenDepartmentCount {
            get {
                return this.lineItemOpenDepartmentCountField;
            }
            set {
                this.lineItemOpenDepartmentCountField = value;
            }
        }
        
        public decimal LineItemOpenDepartmentPercentage {
            get {
                return this.lineItemOpenDepartmentPercentageField;
            }
            set {
                this.lineItemOpenDepartmentPercentageField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LineItemOpenDepartmentPercentageSpecified {
            get {
                return this.lineItemOpenDepartmentPercentageFieldSpecified;
            }
            set {
                this.lineItemOpenDepartmentPercentageFieldSpecified = value;
            }
        }
        
        public decimal RingTime {
            get {
                return this.ringTimeField;
            }
            set {
                this.ringTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool RingTimeSpecified {
            get {
                return this.ringTimeFieldSpecified;
            }
            set {
                this.ringTimeFieldSpecified = value;
            }
        }
        
        public decimal IdleTime {
            get {
                return this.idleTimeField;
            }
            set {
                this.idleTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool IdleTimeSpecified {
            get {
                return this.idleTimeFieldSpecified;
            }
            set {
                this.idleTimeFieldSpecified = value;
            }
        }
        
        public decimal LockTime {
            get {
                return this.lockTimeField;
            }
            set {
                this.lockTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LockTimeSpecified {
            get {
                return this.lockTimeFieldSpecified;
            }
            set {
                this.lockTimeFieldSpecified = value;
            }
        }
        
        public decimal TenderTime {
            get {
                return this.tenderTimeField;
            }
            set {
                this.tenderTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TenderTimeSpecified {
            get {
                return this.tenderTimeFieldSpecified;
            }
            set {
                this.tenderTimeFieldSpecified = value;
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
    }
}
