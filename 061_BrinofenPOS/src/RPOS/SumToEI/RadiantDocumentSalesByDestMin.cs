namespace Brinofen.POS.RPOS.SumToEI {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentSalesByDestMin {
        
        private string businessDateField;
        
        private string destinationIDField;
        
        private string startTimeField;
        
        private string grossTransQtyField;
        
        private string refundTransQtyField;
        
        private string itemGrossSoldAmtField;
        
        private string refundItemAmtField;
        
        private string systemReductionAmtField;
        
        private string systemRefundReductionAmtField;
        
        private string adjSystemNetSoldAmtField;
        
        private string endTimeField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DestinationID {
            get {
                return this.destinationIDField;
            }
            set {
                this.destinationIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string StartTime {
            get {
                return this.startTimeField;
            }
            set {
                this.startTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossTransQty {
            get {
                return this.grossTransQtyField;
            }
            set {
                this.grossTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundTransQty {
            get {
                return this.refundTransQtyField;
            }
            set {
                this.refundTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemGrossSoldAmt {
            get {
                return this.itemGrossSoldAmtField;
            }
            set {
                this.itemGrossSoldAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundItemAmt {
            get {
                return this.refundItemAmtField;
            }
            set {
                this.refundItemAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SystemReductionAmt {
            get {
                return this.systemReductionAmtField;
            }
            set {
                this.systemReductionAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SystemRefundReductionAmt {
            get {
                return this.systemRefundReductionAmtField;
            }
            set {
                this.systemRefundReductionAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string AdjSystemNetSoldAmt {
            get {
                return this.adjSystemNetSoldAmtField;
            }
            set {
                this.adjSystemNetSoldAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EndTime {
            get {
                return this.endTimeField;
            }
            set {
                this.endTimeField = value;
            }
        }
    }
}
