namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class OrderEPDiscount {
        
        private decimal fBaseAmountField;
        
        private bool fBaseAmountFieldSpecified;
        
        private decimal fExemptAmountField;
        
        private bool fExemptAmountFieldSpecified;
        
        private decimal fDiscountAmountField;
        
        private bool fDiscountAmountFieldSpecified;
        
        private decimal dBaseAmountField;
        
        private bool dBaseAmountFieldSpecified;
        
        private decimal dDiscountAmountField;
        
        private bool dDiscountAmountFieldSpecified;
        
        private decimal dTaxAmountField;
        
        private bool dTaxAmountFieldSpecified;
        
        private decimal eBaseAmountField;
        
        private bool eBaseAmountFieldSpecified;
        
        private decimal eExemptAmountField;
        
        private bool eExemptAmountFieldSpecified;
        
        private decimal fTaxExemptNetBaseAmountField;
        
        private bool fTaxExemptNetBaseAmountFieldSpecified;
        
        private decimal eTaxExemptNetBaseAmountField;
        
        private bool eTaxExemptNetBaseAmountFieldSpecified;
        
        private decimal dTaxNetBaseAmountField;
        
        private bool dTaxNetBaseAmountFieldSpecified;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal fBaseAmount {
            get {
                return this.fBaseAmountField;
            }
            set {
                this.fBaseAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool fBaseAmountSpecified {
            get {
                return this.fBaseAmountFieldSpecified;
            }
            set {
                this.fBaseAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal fExemptAmount {
            get {
                return this.fExemptAmountField;
            }
            set {
                this.fExemptAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool fExemptAmountSpecified {
            get {
                return this.fExemptAmountFieldSpecified;
            }
            set {
                this.fExemptAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal fDiscountAmount {
            get {
                return this.fDiscountAmountField;
            }
            set {
                this.fDiscountAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool fDiscountAmountSpecified {
            get {
                return this.fDiscountAmountFieldSpecified;
            }
            set {
                this.fDiscountAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal dBaseAmount {
            get {
                return this.dBaseAmountField;
            }
            set {
                this.dBaseAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dBaseAmountSpecified {
            get {
                return this.dBaseAmountFieldSpecified;
            }
            set {
                this.dBaseAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal dDiscountAmount {
            get {
                return this.dDiscountAmountField;
            }
            set {
                this.dDiscountAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dDiscountAmountSpecified {
            get {
                return this.dDiscountAmountFieldSpecified;
            }
            set {
                this.dDiscountAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal dTaxAmount {
            get {
                return this.dTaxAmountField;
            }
            set {
                this.dTaxAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dTaxAmountSpecified {
            get {
                return this.dTaxAmountFieldSpecified;
            }
            set {
                this.dTaxAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal eBaseAmount {
            get {
                return this.eBaseAmountField;
            }
            set {
                this.eBaseAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool eBaseAmountSpecified {
            get {
                return this.eBaseAmountFieldSpecified;
            }
            set {
                this.eBaseAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal eExemptAmount {
            get {
                return this.eExemptAmountField;
            }
            set {
                this.eExemptAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool eExemptAmountSpecified {
            get {
                return this.eExemptAmountFieldSpecified;
            }
            set {
                this.eExemptAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal fTaxExemptNetBaseAmount {
            get {
                return this.fTaxExemptNetBaseAmountField;
            }
            set {
                this.fTaxExemptNetBaseAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool fTaxExemptNetBaseAmountSpecified {
            get {
                return this.fTaxExemptNetBaseAmountFieldSpecified;
            }
            set {
                this.fTaxExemptNetBaseAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal eTaxExemptNetBaseAmount {
            get {
                return this.eTaxExemptNetBaseAmountField;
            }
            set {
                this.eTaxExemptNetBaseAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool eTaxExemptNetBaseAmountSpecified {
            get {
                return this.eTaxExemptNetBaseAmountFieldSpecified;
            }
            set {
                this.eTaxExemptNetBaseAmountFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal dTaxNetBaseAmount {
            get {
                return this.dTaxNetBaseAmountField;
            }
            set {
                this.dTaxNetBaseAmountField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dTaxNetBaseAmountSpecified {
            get {
                return this.dTaxNetBaseAmountFieldSpecified;
            }
            set {
                this.dTaxNetBaseAmountFieldSpecified = value;
            }
        }
    }
}
