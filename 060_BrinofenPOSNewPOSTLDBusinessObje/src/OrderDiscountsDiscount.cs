namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class OrderDiscountsDiscount {
        
        private string typeField;
        
        private string idField;
        
        private decimal valueField;
        
        private bool valueFieldSpecified;
        
        private decimal taxExemptionValueField;
        
        private bool taxExemptionValueFieldSpecified;
        
        private decimal tSSCValueField;
        
        private bool tSSCValueFieldSpecified;
        
        private decimal taxableAmountField;
        
        private bool taxableAmountFieldSpecified;
        
        private string specialDiscountTypeField;
        
        private decimal customerQtyField;
        
        private bool customerQtyFieldSpecified;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal Value {
            get {
                return this.valueField;
            }
            set {
                this.valueField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValueSpecified {
            get {
                return this.valueFieldSpecified;
            }
            set {
                this.valueFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal TaxExemptionValue {
            get {
                return this.taxExemptionValueField;
            }
            set {
                this.taxExemptionValueField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TaxExemptionValueSpecified {
            get {
                return this.taxExemptionValueFieldSpecified;
            }
            set {
                this.taxExemptionValueFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal TSSCValue {
            get {
                return this.tSSCValueField;
            }
            set {
                this.tSSCValueField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TSSCValueSpecified {
            get {
                return this.tSSCValueFieldSpecified;
            }
            set {
                this.tSSCValueFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal TaxableAmount {
            get {
                return this.taxableAmountField;
            }
            set {
                this.taxableAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TaxableAmountSpecified {
            get {
                return this.taxableAmountFieldSpecified;
            }
            set {
                this.taxableAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string specialDiscountType {
            get {
                return this.specialDiscountTypeField;
            }
            set {
                this.specialDiscountTypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal CustomerQty {
            get {
                return this.customerQtyField;
            }
            set {
                this.customerQtyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CustomerQtySpecified {
            get {
                return this.customerQtyFieldSpecified;
            }
            set {
                this.customerQtyFieldSpecified = value;
            }
        }
    }
}
