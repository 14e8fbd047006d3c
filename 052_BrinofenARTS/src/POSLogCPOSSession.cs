namespace Brinofen.ARTS {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    public partial class POSLogCPOSSession {
        
        private System.DateTime startDateTimestampField;
        
        private bool startDateTimestampFieldSpecified;
        
        private System.DateTime endDateTimestampField;
        
        private bool endDateTimestampFieldSpecified;
        
        private string tillIDField;
        
        private System.DateTime openBusinessDayDateField;
        
        private bool openBusinessDayDateFieldSpecified;
        
        private System.DateTime closeBusinessDayDateField;
        
        private bool closeBusinessDayDateFieldSpecified;
        
        private ulong openTransactionSequenceNumberField;
        
        private bool openTransactionSequenceNumberFieldSpecified;
        
        private ulong closeTransactionSequenceNumberField;
        
        private bool closeTransactionSequenceNumberFieldSpecified;
        
        private POSLogTCSettle sessionSettleField;
        
        private ulong lastTransactionSequenceNumberField;
        
        private bool lastTransactionSequenceNumberFieldSpecified;
        
        private string accountabilityField;
        
        public POSLogCPOSSession() {
            this.accountabilityField = "Operator";
        }
        
        /// <remarks/>
        public System.DateTime StartDateTimestamp {
            get {
                return this.startDateTimestampField;
            }
            set {
                this.startDateTimestampField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool StartDateTimestampSpecified {
            get {
                return this.startDateTimestampFieldSpecified;
            }
            set {
                this.startDateTimestampFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public System.DateTime EndDateTimestamp {
            get {
                return this.endDateTimestampField;
            }
            set {
                this.endDateTimestampField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool EndDateTimestampSpecified {
            get {
                return this.endDateTimestampFieldSpecified;
            }
            set {
                this.endDateTimestampFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public string TillID {
            get {
                return this.tillIDField;
            }
            set {
                this.tillIDField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime OpenBusinessDayDate {
            get {
                return this.openBusinessDayDateField;
            }
            set {
                this.openBusinessDayDateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool OpenBusinessDayDateSpecified {
            get {
                return this.openBusinessDayDateFieldSpecified;
            }
            set {
                this.openBusinessDayDateFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime CloseBusinessDayDate {
            get {
                return this.closeBusinessDayDateField;
            }
            set {
                this.closeBusinessDayDateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CloseBusinessDayDateSpecified {
            get {
                return this.closeBusinessDayDateFieldSpecified;
            }
            set {
                this.closeBusinessDayDateFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public ulong OpenTransactionSequenceNumber {
            get {
                return this.openTransactionSequenceNumberField;
            }
            set {
                this.openTransactionSequenceNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool OpenTransactionSequenceNumberSpecified {
            get {
                return this.openTransactionSequenceNumberFieldSpecified;
            }
            set {
                this.openTransactionSequenceNumberFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public ulong CloseTransactionSequenceNumber {
            get {
                return this.closeTransactionSequenceNumberField;
            }
            set {
                this.closeTransactionSequenceNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CloseTransactionSequenceNumberSpecified {
            get {
                return this.closeTransactionSequenceNumberFieldSpecified;
            }
            set {
                this.closeTransactionSequenceNumberFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public POSLogTCSettle SessionSettle {
            get {
                return this.sessionSettleField;
            }
            set {
                this.sessionSettleField = value;
            }
        }
        
        /// <remarks/>
        public ulong LastTransactionSequenceNumber {
            get {
                return this.lastTransactionSequenceNumberField;
            }
            set {
                this.lastTransactionSequenceNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LastTransactionSequenceNumberSpecified {
            get {
                return this.lastTransactionSequenceNumberFieldSpecified;
            }
            set {
                this.lastTransactionSequenceNumberFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute("Operator")]
        public string Accountability {
            get {
                return this.accountabilityField;
            }
            set {
                this.accountabilityField = value;
            }
        }
    }
}
