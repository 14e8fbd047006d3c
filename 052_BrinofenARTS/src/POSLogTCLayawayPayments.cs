namespace Brinofen.ARTS {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogTCLayawayPayments {
        
        private POSLogTCTenderTotal[] tenderField;
        
        private POSLogTotals totalsField;
        
        [System.Xml.Serialization.XmlElementAttribute("Tender")]
        public POSLogTCTenderTotal[] Tender {
            get {
                return this.tenderField;
            }
            set {
                this.tenderField = value;
            }
        }
        
        public POSLogTotals Totals {
            get {
                return this.totalsField;
            }
            set {
                this.totalsField = value;
            }
        }
    }
}
