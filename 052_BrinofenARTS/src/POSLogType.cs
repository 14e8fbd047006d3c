namespace Brinofen.ARTS {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Xml.Serialization.XmlRootAttribute("POSLog", Namespace="http://www.nrf-arts.org/IXRetail/namespace/", IsNullable=false)]
    public class POSLogType {
        
        private POSLogBatch batchField;
        
        private POSLogTransaction[] transactionField;
        
        private POSLogActivitySummary tenderSummaryField;
        
        private POSLogTillSummary tillSummaryField;
        
        private POSLogWorkstationSummary workstationSummaryField;
        
        private System.Xml.XmlElement[] anyField;
        
        /// <remarks/>
        public POSLogBatch Batch {
            get {
                return this.batchField;
            }
            set {
                this.batchField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Transaction")]
        public POSLogTransaction[] Transaction {
            get {
                return this.transactionField;
            }
            set {
                this.transactionField = value;
            }
        }
        
        /// <remarks/>
        public POSLogActivitySummary TenderSummary {
            get {
                return this.tenderSummaryField;
            }
            set {
                this.tenderSummaryField = value;
            }
        }
        
        /// <remarks/>
        public POSLogTillSummary TillSummary {
            get {
                return this.tillSummaryField;
            }
            set {
                this.tillSummaryField = value;
            }
        }
        
        /// <remarks/>
        public POSLogWorkstationSummary WorkstationSummary {
            get {
                return this.workstationSummaryField;
            }
            set {
                this.workstationSummaryField = value;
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
