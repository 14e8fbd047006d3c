namespace Brinofen.ARTS {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogTCStoreCoupon {
        
        private POSLogTotals totalsField;
        
        private POSLogTCCouponSummary[] couponSummaryField;
        
        public POSLogTotals Totals {
            get {
                return this.totalsField;
            }
            set {
                this.totalsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("CouponSummary")]
        public POSLogTCCouponSummary[] CouponSummary {
            get {
                return this.couponSummaryField;
            }
            set {
                this.couponSummaryField = value;
            }
        }
    }
}
