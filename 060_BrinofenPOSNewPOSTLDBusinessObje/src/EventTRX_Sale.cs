using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_Sale
    {

        private Order orderField;

        private EventTRX_SaleCustomInfo customInfoField;

        private EventTRX_SaleStatus statusField;

        private EventTRX_SalePOD pODField;

        public Order Order
        {
            get
            {
                return this.orderField;
            }
            set
            {
                this.orderField = value;
            }
        }

        public EventTRX_SaleCustomInfo CustomInfo
        {
            get
            {
                return this.customInfoField;
            }
            set
            {
                this.customInfoField = value;
            }
        }

        [XmlAttribute()]
        public EventTRX_SaleStatus status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        [XmlAttribute()]
        public EventTRX_SalePOD POD
        {
            get
            {
                return this.pODField;
            }
            set
            {
                this.pODField = value;
            }
        }
    }
}
