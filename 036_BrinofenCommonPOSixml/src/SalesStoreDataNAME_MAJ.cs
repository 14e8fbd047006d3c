using System.Xml.Serialization;

namespace Brinofen.Common.POSixml {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class SalesStoreDataNAME_MAJ {
        private short majorIndexField;

        private bool majorIndexFieldSpecified;

        private string nAMEField;

        private SalesStoreDataNAME_MAJNAME_MIN[] nAME_MINField;

        private string cODEField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short MajorIndex {
            get {
                return this.majorIndexField;
            }
            set {
                this.majorIndexField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MajorIndexSpecified {
            get {
                return this.majorIndexFieldSpecified;
            }
            set {
                this.majorIndexFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NAME {
            get {
                return this.nAMEField;
            }
            set {
                this.nAMEField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("NAME_MIN", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataNAME_MAJNAME_MIN[] NAME_MIN {
            get {
                return this.nAME_MINField;
            }
            set {
                this.nAME_MINField = value;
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
