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
    public class SalesStoreDataDateTransactCheckMainitemOptions
    {
        private double iNV_NUMBERField;

        private bool iNV_NUMBERFieldSpecified;

        private double mULTIPLIERField;

        private bool mULTIPLIERFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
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
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double MULTIPLIER
        {
            get
            {
                return this.mULTIPLIERField;
            }
            set
            {
                this.mULTIPLIERField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MULTIPLIERSpecified
        {
            get
            {
                return this.mULTIPLIERFieldSpecified;
            }
            set
            {
                this.mULTIPLIERFieldSpecified = value;
            }
        }
    }
}
