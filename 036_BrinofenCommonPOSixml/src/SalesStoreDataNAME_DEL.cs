using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;
namespace Brinofen.Common.POSixml {
    /// <remarks/>
    [GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(AnonymousType=true)]
    public class SalesStoreDataNAME_DEL {
        private const string FieldSplit = ">><<";

        private short iNDEXField;

        private bool iNDEXFieldSpecified;

        private string nAMEField;

        private string cODEField;

        public string PluCode {
            get { return CODE + FieldSplit + NAME; }
        }

        /// <remarks/>
        [XmlAttributeAttribute()]
        public short INDEX {
            get {
                return this.iNDEXField;
            }
            set {
                this.iNDEXField = value;
            }
        }

        /// <remarks/>
        [XmlIgnoreAttribute()]
        public bool INDEXSpecified {
            get {
                return this.iNDEXFieldSpecified;
            }
            set {
                this.iNDEXFieldSpecified = value;
            }
        }

        /// <remarks/>
        [XmlAttributeAttribute()]
        public string NAME {
            get {
                return this.nAMEField;
            }
            set {
                this.nAMEField = value;
            }
        }

        /// <remarks/>
        [XmlAttributeAttribute()]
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
