namespace Brinofen.ARTS {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogTCLoans {
        
        private POSLogTCTenderTotal[] tenderField;
        
        private POSLogTotals totalField;
        
        [System.Xml.Serialization.XmlElementAttribute("Tender")]
        public POSLogTCTenderTotal[] Tender {
            get {
                return this.tenderField;
            }
            set {
                this.tenderField = value;
            }
        }
        
        public POSLogTotals Total {
            get {
                return this.totalField;
            }
            set {
                this.totalField = value;
            }
        }
    }
}
