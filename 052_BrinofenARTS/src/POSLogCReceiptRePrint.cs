namespace Brinofen.ARTS {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    public partial class POSLogCReceiptRePrint {
        
        private ulong lineSequenceNumberField;
        
        private bool lineSequenceNumberFieldSpecified;
        
        private POSLogCReceiptRePrintTransactionLink transactionLinkField;
        
        private POSLogCReceiptRePrintCustomer customerField;
        
        private string typeCodeField;
        
        public POSLogCReceiptRePrint() {
            this.typeCodeField = "ReceiptReprint";
        }
        
        /// <remarks/>
        public ulong LineSequenceNumber {
            get {
                return this.lineSequenceNumberField;
            }
            set {
                this.lineSequenceNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LineSequenceNumberSpecified {
            get {
                return this.lineSequenceNumberFieldSpecified;
            }
            set {
                this.lineSequenceNumberFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public POSLogCReceiptRePrintTransactionLink TransactionLink {
            get {
                return this.transactionLinkField;
            }
            set {
                this.transactionLinkField = value;
            }
        }
        
        /// <remarks/>
        public POSLogCReceiptRePrintCustomer Customer {
            get {
                return this.customerField;
            }
            set {
                this.customerField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute("ReceiptReprint")]
        public string TypeCode {
            get {
                return this.typeCodeField;
            }
            set {
                this.typeCodeField = value;
            }
        }
    }
}
