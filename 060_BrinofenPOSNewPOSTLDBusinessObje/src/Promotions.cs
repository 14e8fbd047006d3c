namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class Promotions {
        
        private PromotionsPromotion[] promotionField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Promotion")]
        public PromotionsPromotion[] Promotion {
            get {
                return this.promotionField;
            }
            set {
                this.promotionField = value;
            }
        }
    }
}
