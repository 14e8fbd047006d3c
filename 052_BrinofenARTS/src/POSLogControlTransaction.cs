namespace Brinofen.ARTS {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    public partial class POSLogControlTransaction {
        
        private string shiftField;
        
        private string dayPartField;
        
        private string reasonCodeField;
        
        private object[] itemsField;
        
        private ItemsChoiceType2[] itemsElementNameField;
        
        /// <remarks/>
        public string Shift {
            get {
                return this.shiftField;
            }
            set {
                this.shiftField = value;
            }
        }
        
        /// <remarks/>
        public string DayPart {
            get {
                return this.dayPartField;
            }
            set {
                this.dayPartField = value;
            }
        }
        
        /// <remarks/>
        public string ReasonCode {
            get {
                return this.reasonCodeField;
            }
            set {
                this.reasonCodeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        [System.Xml.Serialization.XmlElementAttribute("ApplicationEvent", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("AutoSignoff", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("BadPassword", typeof(bool))]
        [System.Xml.Serialization.XmlElementAttribute("BusinessEOD", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("BusinessSOD", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("DayPartEnd", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("DayPartStart", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("DeviceOff", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("DeviceOn", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("DeviceStatus", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("DrawerLimitExceeded", typeof(POSLogCDrawerLimitExceeded))]
        [System.Xml.Serialization.XmlElementAttribute("EndOfLog", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("Heartbeat", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("InvalidSignon", typeof(POSLogCInvalidSignon))]
        [System.Xml.Serialization.XmlElementAttribute("LogEvent", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("LoyaltyRedemptionFailure", typeof(LoyaltyRedemptionFailureType))]
        [System.Xml.Serialization.XmlElementAttribute("NoSale", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("OSShutdown", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("OperatorLock", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("OperatorSignOff", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("OperatorSignOn", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("OperatorUnLock", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("POSEOD", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("POSRestart", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("POSSOD", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("POSShutdown", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("POSStartup", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("PasswordAuthorization", typeof(POSLogCPasswordAuthorization))]
        [System.Xml.Serialization.XmlElementAttribute("PasswordChange", typeof(POSLogCPasswordChange))]
        [System.Xml.Serialization.XmlElementAttribute("PostVoid", typeof(POSLogTotals))]
        [System.Xml.Serialization.XmlElementAttribute("PriceChange", typeof(POSLogCPriceChange))]
        [System.Xml.Serialization.XmlElementAttribute("PrintDispatchDocket", typeof(POSLogCReceiptRePrint))]
        [System.Xml.Serialization.XmlElementAttribute("ReceiptReprint", typeof(POSLogCReceiptRePrint))]
        [System.Xml.Serialization.XmlElementAttribute("Refund", typeof(POSLogTotals))]
        [System.Xml.Serialization.XmlElementAttribute("SetCashierMode", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("ShiftEnd", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("ShiftStart", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("StoredValueFund", typeof(StoredValueFundType))]
        [System.Xml.Serialization.XmlElementAttribute("SuspendDelete", typeof(POSLogTotals))]
        [System.Xml.Serialization.XmlElementAttribute("TillEOD", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("TillMovement", typeof(POSLogControlTransactionTillMovement))]
        [System.Xml.Serialization.XmlElementAttribute("TillSOD", typeof(POSLogCPOSSession))]
        [System.Xml.Serialization.XmlElementAttribute("TransactionVoid", typeof(POSLogTotals))]
        [System.Xml.Serialization.XmlElementAttribute("UnauthorizedOpen", typeof(System.DateTime))]
        [System.Xml.Serialization.XmlElementAttribute("Void", typeof(POSLogTotals))]
        [System.Xml.Serialization.XmlElementAttribute("Voucher", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public object[] Items {
            get {
                return this.itemsField;
            }
            set {
                this.itemsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ItemsElementName")]
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType2[] ItemsElementName {
            get {
                return this.itemsElementNameField;
            }
            set {
                this.itemsElementNameField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    public partial class POSLogControlTransactionTillMovement {
        
        private POSLogTotals[] totalField;
        
        private string actionField;
        
        public POSLogControlTransactionTillMovement() {
            this.actionField = "In";
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Total")]
        public POSLogTotals[] Total {
            get {
                return this.totalField;
            }
            set {
                this.totalField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValueAttribute("In")]
        public string Action {
            get {
                return this.actionField;
            }
            set {
                this.actionField = value;
            }
        }
    }
}
