using System;
using System.Xml.Serialization;

namespace Brinofen.Common.POSixml
{
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreDataDateTransactCheckMainitemItemdisc
    {

        private short tYPEField;

        private bool tYPEFieldSpecified;

        private short dISC_NUMField;

        private bool dISC_NUMFieldSpecified;

        private double aMOUNTField;

        private bool aMOUNTFieldSpecified;

        private double iNV_NUMBERField;

        private bool iNV_NUMBERFieldSpecified;

        private double mENU_ITEMField;

        private bool mENU_ITEMFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TYPE
        {
            get
            {
                return this.tYPEField;
            }
            set
            {
                this.tYPEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TYPESpecified
        {
            get
            {
                return this.tYPEFieldSpecified;
            }
            set
            {
                this.tYPEFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short DISC_NUM
        {
            get
            {
                return this.dISC_NUMField;
            }
            set
            {
                this.dISC_NUMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_NUMSpecified
        {
            get
            {
                return this.dISC_NUMFieldSpecified;
            }
            set
            {
                this.dISC_NUMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double AMOUNT
        {
            get
            {
                return this.aMOUNTField;
            }
            set
            {
                this.aMOUNTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AMOUNTSpecified
        {
            get
            {
                return this.aMOUNTFieldSpecified;
            }
            set
            {
                this.aMOUNTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double INV_NUMBER
        {
            get
            {
                return this.iNV_NUMBERField;
            }
            set
            {
                this.iNV_NUMBERField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool INV_NUMBERSpecified
        {
            get
            {
                return this.iNV_NUMBERFieldSpecified;
            }
            set
            {
                this.iNV_NUMBERFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MENU_ITEM
        {
            get
            {
                return this.mENU_ITEMField;
            }
            set
            {
                this.mENU_ITEMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MENU_ITEMSpecified
        {
            get
            {
                return this.mENU_ITEMFieldSpecified;
            }
            set
            {
                this.mENU_ITEMFieldSpecified = value;
            }
        }
    }
}
