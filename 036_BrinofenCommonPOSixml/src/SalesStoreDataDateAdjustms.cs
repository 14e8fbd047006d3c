using System;
using System.Xml.Serialization;

namespace Brinofen.Common.POSixml {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class SalesStoreDataDateAdjustms {
        private short aDJ_TYPEField;

        private bool aDJ_TYPEFieldSpecified;

        private string tIMEField;

        private System.DateTime lOG_DATEField;

        private bool lOG_DATEFieldSpecified;

        private short tO_ACCTNUMField;

        private bool tO_ACCTNUMFieldSpecified;

        private string tO_ACCTNAMField;

        private double aMOUNTField;

        private bool aMOUNTFieldSpecified;

        private short aCCT_NUMField;

        private bool aCCT_NUMFieldSpecified;

        private string aCCT_NAMEField;

        private short cASHIER_IDField;

        private bool cASHIER_IDFieldSpecified;

        private short sERVER_IDField;

        private bool sERVER_IDFieldSpecified;

        private short tERM_NOField;

        private bool tERM_NOFieldSpecified;

        private short sHIFTField;

        private bool sHIFTFieldSpecified;

        private short tAX_NOField;

        private bool tAX_NOFieldSpecified;

        private double tAX_AMOUNTField;

        private bool tAX_AMOUNTFieldSpecified;

        private double tIP_AMOUNTField;

        private bool tIP_AMOUNTFieldSpecified;

        private short cC_NUMField;

        private bool cC_NUMFieldSpecified;

        private string cC_NAMEField;

        private short cATEGORYField;

        private bool cATEGORYFieldSpecified;

        private double mENU_ITEMField;

        private bool mENU_ITEMFieldSpecified;

        private short qUANTITYField;

        private bool qUANTITYFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short ADJ_TYPE {
            get {
                return this.aDJ_TYPEField;
            }
            set {
                this.aDJ_TYPEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ADJ_TYPESpecified {
            get {
                return this.aDJ_TYPEFieldSpecified;
            }
            set {
                this.aDJ_TYPEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TIME {
            get {
                return this.tIMEField;
            }
            set {
                this.tIMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public System.DateTime LOG_DATE {
            get {
                return this.lOG_DATEField;
            }
            set {
                this.lOG_DATEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool LOG_DATESpecified {
            get {
                return this.lOG_DATEFieldSpecified;
            }
            set {
                this.lOG_DATEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TO_ACCTNUM {
            get {
                return this.tO_ACCTNUMField;
            }
            set {
                this.tO_ACCTNUMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TO_ACCTNUMSpecified {
            get {
                return this.tO_ACCTNUMFieldSpecified;
            }
            set {
                this.tO_ACCTNUMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TO_ACCTNAM {
            get {
                return this.tO_ACCTNAMField;
            }
            set {
                this.tO_ACCTNAMField = value;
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
        public short ACCT_NUM {
            get {
                return this.aCCT_NUMField;
            }
            set {
                this.aCCT_NUMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ACCT_NUMSpecified {
            get {
                return this.aCCT_NUMFieldSpecified;
            }
            set {
                this.aCCT_NUMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ACCT_NAME {
            get {
                return this.aCCT_NAMEField;
            }
            set {
                this.aCCT_NAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short CASHIER_ID {
            get {
                return this.cASHIER_IDField;
            }
            set {
                this.cASHIER_IDField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CASHIER_IDSpecified {
            get {
                return this.cASHIER_IDFieldSpecified;
            }
            set {
                this.cASHIER_IDFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SERVER_ID {
            get {
                return this.sERVER_IDField;
            }
            set {
                this.sERVER_IDField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SERVER_IDSpecified {
            get {
                return this.sERVER_IDFieldSpecified;
            }
            set {
                this.sERVER_IDFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TERM_NO {
            get {
                return this.tERM_NOField;
            }
            set {
                this.tERM_NOField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TERM_NOSpecified {
            get {
                return this.tERM_NOFieldSpecified;
            }
            set {
                this.tERM_NOFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SHIFT {
            get {
                return this.sHIFTField;
            }
            set {
                this.sHIFTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SHIFTSpecified {
            get {
                return this.sHIFTFieldSpecified;
            }
            set {
                this.sHIFTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TAX_NO {
            get {
                return this.tAX_NOField;
            }
            set {
                this.tAX_NOField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_NOSpecified {
            get {
                return this.tAX_NOFieldSpecified;
            }
            set {
                this.tAX_NOFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_AMOUNT {
            get {
                return this.tAX_AMOUNTField;
            }
            set {
                this.tAX_AMOUNTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_AMOUNTSpecified {
            get {
                return this.tAX_AMOUNTFieldSpecified;
            }
            set {
                this.tAX_AMOUNTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TIP_AMOUNT {
            get {
                return this.tIP_AMOUNTField;
            }
            set {
                this.tIP_AMOUNTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TIP_AMOUNTSpecified {
            get {
                return this.tIP_AMOUNTFieldSpecified;
            }
            set {
                this.tIP_AMOUNTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short CC_NUM {
            get {
                return this.cC_NUMField;
            }
            set {
                this.cC_NUMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CC_NUMSpecified {
            get {
                return this.cC_NUMFieldSpecified;
            }
            set {
                this.cC_NUMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CC_NAME {
            get {
                return this.cC_NAMEField;
            }
            set {
                this.cC_NAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short CATEGORY {
            get {
                return this.cATEGORYField;
            }
            set {
                this.cATEGORYField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CATEGORYSpecified {
            get {
                return this.cATEGORYFieldSpecified;
            }
            set {
                this.cATEGORYFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MENU_ITEM {
            get {
                return this.mENU_ITEMField;
            }
            set {
                this.mENU_ITEMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MENU_ITEMSpecified {
            get {
                return this.mENU_ITEMFieldSpecified;
            }
            set {
                this.mENU_ITEMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short QUANTITY {
            get {
                return this.qUANTITYField;
            }
            set {
                this.qUANTITYField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool QUANTITYSpecified {
            get {
                return this.qUANTITYFieldSpecified;
            }
            set {
                this.qUANTITYFieldSpecified = value;
            }
        }
    }
}
