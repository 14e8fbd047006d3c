using System.Xml.Serialization;

namespace Brinofen.Common.POSixml {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class SalesStoreDataDateNRT_Totals {
        private double nRT_STARTField;

        private bool nRT_STARTFieldSpecified;

        private double nRT_ENDField;

        private bool nRT_ENDFieldSpecified;

        private double nRT_OPNTABField;

        private bool nRT_OPNTABFieldSpecified;

        private double nRT_DELITMField;

        private bool nRT_DELITMFieldSpecified;

        private double nRT_DSCSUBField;

        private bool nRT_DSCSUBFieldSpecified;

        private double nRT_ADDSLSField;

        private bool nRT_ADDSLSFieldSpecified;

        private double nRT_OVRINGField;

        private bool nRT_OVRINGFieldSpecified;

        private double nRT_POSOVRField;

        private bool nRT_POSOVRFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_START {
            get {
                return this.nRT_STARTField;
            }
            set {
                this.nRT_STARTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_STARTSpecified {
            get {
                return this.nRT_STARTFieldSpecified;
            }
            set {
                this.nRT_STARTFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_END {
            get {
                return this.nRT_ENDField;
            }
            set {
                this.nRT_ENDField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_ENDSpecified {
            get {
                return this.nRT_ENDFieldSpecified;
            }
            set {
                this.nRT_ENDFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_OPNTAB {
            get {
                return this.nRT_OPNTABField;
            }
            set {
                this.nRT_OPNTABField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_OPNTABSpecified {
            get {
                return this.nRT_OPNTABFieldSpecified;
            }
            set {
                this.nRT_OPNTABFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_DELITM {
            get {
                return this.nRT_DELITMField;
            }
            set {
                this.nRT_DELITMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_DELITMSpecified {
            get {
                return this.nRT_DELITMFieldSpecified;
            }
            set {
                this.nRT_DELITMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_DSCSUB {
            get {
                return this.nRT_DSCSUBField;
            }
            set {
                this.nRT_DSCSUBField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_DSCSUBSpecified {
            get {
                return this.nRT_DSCSUBFieldSpecified;
            }
            set {
                this.nRT_DSCSUBFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_ADDSLS {
            get {
                return this.nRT_ADDSLSField;
            }
            set {
                this.nRT_ADDSLSField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_ADDSLSSpecified {
            get {
                return this.nRT_ADDSLSFieldSpecified;
            }
            set {
                this.nRT_ADDSLSFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_OVRING {
            get {
                return this.nRT_OVRINGField;
            }
            set {
                this.nRT_OVRINGField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_OVRINGSpecified {
            get {
                return this.nRT_OVRINGFieldSpecified;
            }
            set {
                this.nRT_OVRINGFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double NRT_POSOVR {
            get {
                return this.nRT_POSOVRField;
            }
            set {
                this.nRT_POSOVRField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NRT_POSOVRSpecified {
            get {
                return this.nRT_POSOVRFieldSpecified;
            }
            set {
                this.nRT_POSOVRFieldSpecified = value;
            }
        }
    }
}
