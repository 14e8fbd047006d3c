namespace Brinofen.ARTS {
    using System.Xml.Serialization;


    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogITLineItem {
        
        private POSLogITLineItemItemID itemIDField;
        
        private string ePCField;
        
        private QuantityCommonData quantityOrderedField;
        
        private QuantityCommonData quantityReceivedField;
        
        private UnitPriceCommonData unitCostField;
        
        private UnitPriceCommonData totalCostField;
        
        private string cartonNumberField;
        
        private string lineItemNumberField;
        
        private OperatorCommonData userIDField;
        
        private string descriptionField;
        
        private string discrepancyReasonField;
        
        private System.DateTime discrepancyDateField;
        
        private bool discrepancyDateFieldSpecified;
        
        private string dispositionBoxNumberField;
        
        private string dispositionCodeField;
        
        private string dispositionAuthorizationNumberField;
        
        private QuantityCommonData dispositionQuantityField;
        
        private System.Xml.XmlElement[] anyField;
        
        public POSLogITLineItemItemID ItemID {
            get {
                return this.itemIDField;
            }
            set {
                this.itemIDField = value;
            }
        }
        
        public string EPC {
            get {
                return this.ePCField;
            }
            set {
                this.ePCField = value;
            }
        }
        
        public QuantityCommonData QuantityOrdered {
            get {
                return this.quantityOrderedField;
            }
            set {
                this.quantityOrderedField = value;
            }
        }
        
        public QuantityCommonData QuantityReceived {
            get {
                return this.quantityReceivedField;
            }
            set {
                this.quantityReceivedField = value;
            }
        }
        
        public UnitPriceCommonData UnitCost {
            get {
                return this.unitCostField;
            }
            set {
                this.unitCostField = value;
            }
        }
        
        public UnitPriceCommonData TotalCost {
            get {
                return this.totalCostField;
            }
            set {
                this.totalCostField = value;
            }
        }
        
        public string CartonNumber {
            get {
                return this.cartonNumberField;
            }
            set {
                this.cartonNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string LineItemNumber {
            get {
                return this.lineItemNumberField;
            }
            set {
                this.lineItemNumberField = value;
            }
        }
        
        public OperatorCommonData UserID {
            get {
                return this.userIDField;
            }
            set {
                this.userIDField = value;
            }
        }
        
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        public string DiscrepancyReason {
            get {
                return this.discrepancyReasonField;
            }
            set {
                this.discrepancyReasonField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime DiscrepancyDate {
            get {
                return this.discrepancyDateField;
            }
            set {
                this.discrepancyDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DiscrepancyDateSpecified {
            get {
                return this.discrepancyDateFieldSpecified;
            }
            set {
                this.discrepancyDateFieldSpecified = value;
            }
        }
        
        public string DispositionBoxNumber {
            get {
                return this.dispositionBoxNumberField;
            }
            set {
                this.dispositionBoxNumberField = value;
            }
        }
        
        public string DispositionCode {
            get {
                return this.dispositionCodeField;
            }
            set {
                this.dispositionCodeField = value;
            }
        }
        
        public string DispositionAuthorizationNumber {
            get {
                return this.dispositionAuthorizationNumberField;
            }
            set {
                this.dispositionAuthorizationNumberField = value;
            }
        }
        
        public QuantityCommonData DispositionQuantity {
            get {
                return this.dispositionQuantityField;
            }
            set {
                this.dispositionQuantityField = value;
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
