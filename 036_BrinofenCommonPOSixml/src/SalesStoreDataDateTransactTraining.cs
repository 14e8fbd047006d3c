using System.Xml.Serialization;

namespace Brinofen.Common.POSixml {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class SalesStoreDataDateTransactTraining {
        private short pAY_ITM_NOField;

        private bool pAY_ITM_NOFieldSpecified;

        private short pAY_TYPEField;

        private bool pAY_TYPEFieldSpecified;

        private double mGR_TRN_NOField;

        private bool mGR_TRN_NOFieldSpecified;

        private double aMOUNTField;

        private bool aMOUNTFieldSpecified;

        private double tIPField;

        private bool tIPFieldSpecified;

        private double cASH_PDOUTField;

        private bool cASH_PDOUTFieldSpecified;

        private double iSSUEField;

        private bool iSSUEFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PAY_ITM_NO {
            get {
                return this.pAY_ITM_NOField;
            }
            set {
                this.pAY_ITM_NOField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PAY_ITM_NOSpecified {
            get {
                return this.pAY_ITM_NOFieldSpecified;
            }
            set {
                this.pAY_ITM_NOFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PAY_TYPE {
            get {
                return this.pAY_TYPEField;
            }
            set {
                this.pAY_TYPEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PAY_TYPESpecified {
            get {
                return this.pAY_TYPEFieldSpecified;
            }
            set {
                this.pAY_TYPEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MGR_TRN_NO {
            get {
                return this.mGR_TRN_NOField;
            }
            set {
                this.mGR_TRN_NOField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MGR_TRN_NOSpecified {
            get {
                return this.mGR_TRN_NOFieldSpecified;
            }
            set {
                this.mGR_TRN_NOFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double AMOUNT {
            get {
                return this.aMOUNTField;
            }
            set {
                this.aMOUNTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AMOUNTSpecified {
            get {
                return this.aMOUNTFieldSpecified;
            }
            set {
                this.aMOUNTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TIP {
            get {
                return this.tIPField;
            }
            set {
                this.tIPField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TIPSpecified {
            get {
                return this.tIPFieldSpecified;
            }
            set {
                this.tIPFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CASH_PDOUT {
            get {
                return this.cASH_PDOUTField;
            }
            set {
                this.cASH_PDOUTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CASH_PDOUTSpecified {
            get {
                return this.cASH_PDOUTFieldSpecified;
            }
            set {
                this.cASH_PDOUTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double ISSUE {
            get {
                return this.iSSUEField;
            }
            set {
                this.iSSUEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISSUESpecified {
            get {
                return this.iSSUEFieldSpecified;
            }
            set {
                this.iSSUEFieldSpecified = value;
            }
        }
    }
}
