using System.Xml.Serialization;
using System;

namespace Brinofen.ARTS {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionPickup : RetailTransactionCustomer {
        
        private System.DateTime preferredDateTimeField;
        
        private bool preferredDateTimeFieldSpecified;
        
        private System.DateTime actualDateTimeField;
        
        private bool actualDateTimeFieldSpecified;
        
        private string methodField;
        
        private string notesField;

        /// <remarks/>
        public System.DateTime PreferredDateTime {
            get {
                return this.preferredDateTimeField;
            }
            set {
                this.preferredDateTimeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PreferredDateTimeSpecified {
            get {
                return this.preferredDateTimeFieldSpecified;
            }
            set {
                this.preferredDateTimeFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public System.DateTime ActualDateTime {
            get {
                return this.actualDateTimeField;
            }
            set {
                this.actualDateTimeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ActualDateTimeSpecified {
            get {
                return this.actualDateTimeFieldSpecified;
            }
            set {
                this.actualDateTimeFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public string Method {
            get {
                return this.methodField;
            }
            set {
                this.methodField = value;
            }
        }
        
        /// <remarks/>
        public string Notes {
            get {
                return this.notesField;
            }
            set {
                this.notesField = value;
            }
        }
    }
}
