using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_TaxTableTaxType
    {

        private string taxIdField;

        private string taxDescriptionField;

        private decimal taxRateField;

        private string taxBasisField;

        private string taxCalcTypeField;

        private EventTRX_TaxTableTaxTypeRounding roundingField;

        private string precisionField;

        private EventTRX_TaxTableTaxTypeTaxBreakDown[] taxBreakDownField;

        [XmlElement(DataType = "integer")]
        public string TaxId
        {
            get
            {
                return this.taxIdField;
            }
            set
            {
                this.taxIdField = value;
            }
        }

        public string TaxDescription
        {
            get
            {
                return this.taxDescriptionField;
            }
            set
            {
                this.taxDescriptionField = value;
            }
        }

        public decimal TaxRate
        {
            get
            {
                return this.taxRateField;
            }
            set
            {
                this.taxRateField = value;
            }
        }

        public string TaxBasis
        {
            get
            {
                return this.taxBasisField;
            }
            set
            {
                this.taxBasisField = value;
            }
        }

        public string TaxCalcType
        {
            get
            {
                return this.taxCalcTypeField;
            }
            set
            {
                this.taxCalcTypeField = value;
            }
        }

        public EventTRX_TaxTableTaxTypeRounding Rounding
        {
            get
            {
                return this.roundingField;
            }
            set
            {
                this.roundingField = value;
            }
        }

        [XmlElement(DataType = "integer")]
        public string Precision
        {
            get
            {
                return this.precisionField;
            }
            set
            {
                this.precisionField = value;
            }
        }

        [XmlElement("TaxBreakDown")]
        public EventTRX_TaxTableTaxTypeTaxBreakDown[] TaxBreakDown
        {
            get
            {
                return this.taxBreakDownField;
            }
            set
            {
                this.taxBreakDownField = value;
            }
        }
    }
}
