namespace Brinofen.ARTS {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogICTFulfillmentAcknowledgement {
        
        private string serialNumberField;
        
        private POSLogTransactionLink itemLinkField;
        
        private bool electronicSignatureField;
        
        private System.Xml.XmlElement[] anyField;
        
        public string SerialNumber {
            get {
                return this.serialNumberField;
            }
            set {
                this.serialNumberField = value;
            }
        }
        
        public POSLogTransactionLink ItemLink {
            get {
                return this.itemLinkField;
            }
            set {
                this.itemLinkField = value;
            }
        }
        
        public bool ElectronicSignature {
            get {
                return this.electronicSignatureField;
            }
            set {
                this.electronicSignatureField = value;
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
