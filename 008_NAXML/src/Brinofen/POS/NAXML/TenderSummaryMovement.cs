namespace Brinofen.POS.NAXML
{
    using System.Diagnostics;
    using System.Xml.Serialization;
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class TenderSummaryMovement {
        
        private MovementHeader movementHeaderField;
        
        private SalesMovementHeader salesMovementHeaderField;
        
        private TSMDetail[] tSMDetailField;
        
        /// <remarks/>
        public MovementHeader MovementHeader {
            get {
                return this.movementHeaderField;
            }
            set {
                this.movementHeaderField = value;
            }
        }
        
        /// <remarks/>
        public SalesMovementHeader SalesMovementHeader {
            get {
                return this.salesMovementHeaderField;
            }
            set {
                this.salesMovementHeaderField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("TSMDetail")]
        public TSMDetail[] TSMDetail {
            get {
                return this.tSMDetailField;
            }
            set {
                this.tSMDetailField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class TSMDetail {
        
        private Tender tenderField;
        
        private TSMSalesTotals[] tSMSalesTotalsField;
        
        private ComboItemListExtension[] extensionField;

        private System.Xml.XmlElement[] anyField;
        
        /// <remarks/>
        public Tender Tender {
            get {
                return this.tenderField;
            }
            set {
                this.tenderField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("TSMSalesTotals")]
        public TSMSalesTotals[] TSMSalesTotals {
            get {
                return this.tSMSalesTotalsField;
            }
            set {
                this.tSMSalesTotalsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Extension")]
        public ComboItemListExtension[] Extension {
            get {
                return this.extensionField;
            }
            set {
                this.extensionField = value;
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class TSMSalesTotals {
        
        private amount16 currencyField;
        
        private amount12 tenderSalesAmountField;
        
        private string tenderSalesCountField;
        
        private amount12 refundAmountField;
        
        private string refundCountField;
        
        private amount12 voidAmountField;
        
        private string voidCountField;
        
        private amount12 loanAmountField;
        
        private string loanCountField;
        
        private amount12 dropAmountField;
        
        private amount12 dropCountField;
        
        private amount12 tenderNetAmountField;
        
        /// <remarks/>
        public amount16 Currency {
            get {
                return this.currencyField;
            }
            set {
                this.currencyField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TenderSalesAmount {
            get {
                return this.tenderSalesAmountField;
            }
            set {
                this.tenderSalesAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string TenderSalesCount {
            get {
                return this.tenderSalesCountField;
            }
            set {
                this.tenderSalesCountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 RefundAmount {
            get {
                return this.refundAmountField;
            }
            set {
                this.refundAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string RefundCount {
            get {
                return this.refundCountField;
            }
            set {
                this.refundCountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 VoidAmount {
            get {
                return this.voidAmountField;
            }
            set {
                this.voidAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string VoidCount {
            get {
                return this.voidCountField;
            }
            set {
                this.voidCountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 LoanAmount {
            get {
                return this.loanAmountField;
            }
            set {
                this.loanAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="nonNegativeInteger")]
        public string LoanCount {
            get {
                return this.loanCountField;
            }
            set {
                this.loanCountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 DropAmount {
            get {
                return this.dropAmountField;
            }
            set {
                this.dropAmountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 DropCount {
            get {
                return this.dropCountField;
            }
            set {
                this.dropCountField = value;
            }
        }
        
        /// <remarks/>
        public amount12 TenderNetAmount {
            get {
                return this.tenderNetAmountField;
            }
            set {
                this.tenderNetAmountField = value;
            }
        }
    }
}
