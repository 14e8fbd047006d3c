using System.Xml.Serialization;

namespace Brinofen.Common.POSixml {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class SalesStoreDataNAME_JOB {
        private short iNDEXField;

        private bool iNDEXFieldSpecified;

        private short dEPT_NUMField;

        private bool dEPT_NUMFieldSpecified;

        private string nAMEField;

        private string aLT_CODEField;

        private string cODEField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public short INDEX {
            get {
                return this.iNDEXField;
            }
            set {
                this.iNDEXField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool INDEXSpecified {
            get {
                return this.iNDEXFieldSpecified;
            }
            set {
                this.iNDEXFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public short DEPT_NUM {
            get {
                return this.dEPT_NUMField;
            }
            set {
                this.dEPT_NUMField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DEPT_NUMSpecified {
            get {
                return this.dEPT_NUMFieldSpecified;
            }
            set {
                this.dEPT_NUMFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string NAME {
            get {
                return this.nAMEField;
            }
            set {
                this.nAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ALT_CODE {
            get {
                return this.aLT_CODEField;
            }
            set {
                this.aLT_CODEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CODE {
            get {
                return this.cODEField;
            }
            set {
                this.cODEField = value;
            }
        }
    }
}
