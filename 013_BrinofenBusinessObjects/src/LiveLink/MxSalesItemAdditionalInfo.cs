namespace Brinofen.BusinessObjects.LiveLink {
    using System.Xml.Serialization;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class MxSalesItemAdditionalInfo {
        
        private decimal taxRatePercentageField;
        
        public decimal TaxRatePercentage {
            get {
                return this.taxRatePercentageField;
            }
            set {
                this.taxRatePercentageField = value;
            }
        }
    }
}
