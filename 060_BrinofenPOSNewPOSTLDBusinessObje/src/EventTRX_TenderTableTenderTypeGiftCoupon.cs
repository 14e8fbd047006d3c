using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_TenderTableTenderTypeGiftCoupon
    {

        private string legacyIdField;

        private string operatorDefinedField;

        private decimal amountField;

        private bool amountFieldSpecified;

        [XmlAttribute()]
        public string LegacyId
        {
            get
            {
                return this.legacyIdField;
            }
            set
            {
                this.legacyIdField = value;
            }
        }

        [XmlAttribute()]
        public string OperatorDefined
        {
            get
            {
                return this.operatorDefinedField;
            }
            set
            {
                this.operatorDefinedField = value;
            }
        }

        [XmlAttribute()]
        public decimal Amount
        {
            get
            {
                return this.amountField;
            }
            set
            {
                this.amountField = value;
            }
        }

        [XmlIgnore()]
        public bool AmountSpecified
        {
            get
            {
                return this.amountFieldSpecified;
            }
            set
            {
                this.amountFieldSpecified = value;
            }
        }
    }
}
