namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class EventTRX_TenderTableTenderTypeBOG {
        
        private string legacyIdField;
        
        private string operatorDefinedField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LegacyId {
            get {
                return this.legacyIdField;
            }
            set {
                this.legacyIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string OperatorDefined {
            get {
                return this.operatorDefinedField;
            }
            set {
                this.operatorDefinedField = value;
            }
        }
    }
}
