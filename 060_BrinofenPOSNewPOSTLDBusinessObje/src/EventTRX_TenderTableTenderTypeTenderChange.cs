using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_TenderTableTenderTypeTenderChange
    {

        private string idField;

        private string typeField;

        private string roundToMinAmountField;

        private decimal maxAllowedField;

        private bool maxAllowedFieldSpecified;

        [XmlAttribute(DataType = "integer")]
        public string id
        {
            get
            {
                return this.idField;
            }
            set
            {
                this.idField = value;
            }
        }

        [XmlAttribute()]
        public string type
        {
            get
            {
                return this.typeField;
            }
            set
            {
                this.typeField = value;
            }
        }

        [XmlAttribute()]
        public string roundToMinAmount
        {
            get
            {
                return this.roundToMinAmountField;
            }
            set
            {
                this.roundToMinAmountField = value;
            }
        }

        [XmlAttribute()]
        public decimal maxAllowed
        {
            get
            {
                return this.maxAllowedField;
            }
            set
            {
                this.maxAllowedField = value;
            }
        }

        [XmlIgnore()]
        public bool maxAllowedSpecified
        {
            get
            {
                return this.maxAllowedFieldSpecified;
            }
            set
            {
                this.maxAllowedFieldSpecified = value;
            }
        }
    }
}
