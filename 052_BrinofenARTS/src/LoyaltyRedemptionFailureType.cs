namespace Brinofen.ARTS {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    public partial class LoyaltyRedemptionFailureType {
        
        private LoyaltyRedemptionFailureTypeCustomer customerField;
        
        private LoyaltyRedemptionFailureTypeAmount amountField;
        
        private LoyaltyRedemptionFailureTypeReasonCode reasonCodeField;
        
        private System.Xml.XmlElement[] anyField;
        
        /// <remarks/>
        public LoyaltyRedemptionFailureTypeCustomer Customer {
            get {
                return this.customerField;
            }
            set {
                this.customerField = value;
            }
        }
        
        /// <remarks/>
        public LoyaltyRedemptionFailureTypeAmount Amount {
            get {
                return this.amountField;
            }
            set {
                this.amountField = value;
            }
        }
        
        /// <remarks/>
        public LoyaltyRedemptionFailureTypeReasonCode ReasonCode {
            get {
                return this.reasonCodeField;
            }
            set {
                this.reasonCodeField = value;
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
    }
}
