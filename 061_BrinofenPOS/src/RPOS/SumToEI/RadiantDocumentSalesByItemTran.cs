namespace Brinofen.POS.RPOS.SumToEI {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentSalesByItemTran {
        
        private string businessDateField;
        
        private string salesItemIDField;
        
        private string salesTypeIDField;
        
        private string destinationIDField;
        
        private string employeeIDField;
        
        private string shiftIDField;
        
        private string transactionIDField;
        
        private string unitPriceAmtField;
        
        private string itemOrderTimeField;
        
        private string tranTypeIDField;
        
        private string endTimeField;
        
        private string componentFlagField;
        
        private string itemGrossSoldQtyField;
        
        private string itemReductionAmtField;
        
        private string itemRefundReductionAmtField;
        
        private string refundItemQtyField;
        
        private string itemGrossSoldAmtField;
        
        private string transactionLineNumberField;
        
        private string parentItemIDField;
        
        private string originalUnitPriceAmtField;
        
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
        public string SalesItemID {
            get {
                return this.salesItemIDField;
            }
            set {
                this.salesItemIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SalesTypeID {
            get {
                return this.salesTypeIDField;
            }
            set {
                this.salesTypeIDField = value;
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
        public string EmployeeID {
            get {
                return this.employeeIDField;
            }
            set {
                this.employeeIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftID {
            get {
                return this.shiftIDField;
            }
            set {
                this.shiftIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionID {
            get {
                return this.transactionIDField;
            }
            set {
                this.transactionIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string UnitPriceAmt {
            get {
                return this.unitPriceAmtField;
            }
            set {
                this.unitPriceAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemOrderTime {
            get {
                return this.itemOrderTimeField;
            }
            set {
                this.itemOrderTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TranTypeID {
            get {
                return this.tranTypeIDField;
            }
            set {
                this.tranTypeIDField = value;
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
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ComponentFlag {
            get {
                return this.componentFlagField;
            }
            set {
                this.componentFlagField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemGrossSoldQty {
            get {
                return this.itemGrossSoldQtyField;
            }
            set {
                this.itemGrossSoldQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemReductionAmt {
            get {
                return this.itemReductionAmtField;
            }
            set {
                this.itemReductionAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemRefundReductionAmt {
            get {
                return this.itemRefundReductionAmtField;
            }
            set {
                this.itemRefundReductionAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundItemQty {
            get {
                return this.refundItemQtyField;
            }
            set {
                this.refundItemQtyField = value;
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
        public string TransactionLineNumber {
            get {
                return this.transactionLineNumberField;
            }
            set {
                this.transactionLineNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ParentItemID {
            get {
                return this.parentItemIDField;
            }
            set {
                this.parentItemIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OriginalUnitPriceAmt {
            get {
                return this.originalUnitPriceAmtField;
            }
            set {
                this.originalUnitPriceAmtField = value;
            }
        }
    }
}
