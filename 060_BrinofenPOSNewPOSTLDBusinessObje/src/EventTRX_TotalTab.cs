namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class EventTRX_TotalTab {
        
        private string tabNumberField;
        
        private string tabTimeStampField;
        
        private string tabStatusField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="positiveInteger")]
        public string tabNumber {
            get {
                return this.tabNumberField;
            }
            set {
                this.tabNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string tabTimeStamp {
            get {
                return this.tabTimeStampField;
            }
            set {
                this.tabTimeStampField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string tabStatus {
            get {
                return this.tabStatusField;
            }
            set {
                this.tabStatusField = value;
            }
        }
    }
}
