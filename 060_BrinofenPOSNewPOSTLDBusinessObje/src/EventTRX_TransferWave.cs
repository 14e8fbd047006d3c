namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class EventTRX_TransferWave {
        
        private string fromTabNumberField;
        
        private string toTabNumberField;
        
        private string waveOrderKeyField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="positiveInteger")]
        public string fromTabNumber {
            get {
                return this.fromTabNumberField;
            }
            set {
                this.fromTabNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="positiveInteger")]
        public string toTabNumber {
            get {
                return this.toTabNumberField;
            }
            set {
                this.toTabNumberField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string waveOrderKey {
            get {
                return this.waveOrderKeyField;
            }
            set {
                this.waveOrderKeyField = value;
            }
        }
    }
}
