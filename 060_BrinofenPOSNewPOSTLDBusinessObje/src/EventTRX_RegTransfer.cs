using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_RegTransfer
    {

        private EventTRX_RegTransferOperType operTypeField;

        private EventTRX_RegTransferTransferType transferTypeField;

        private string tenderIDField;

        private string tenderNameField;

        private decimal faceValueField;

        private decimal amountField;

        private bool amountFieldSpecified;

        [XmlAttribute()]
        public EventTRX_RegTransferOperType OperType
        {
            get
            {
                return this.operTypeField;
            }
            set
            {
                this.operTypeField = value;
            }
        }

        [XmlAttribute()]
        public EventTRX_RegTransferTransferType TransferType
        {
            get
            {
                return this.transferTypeField;
            }
            set
            {
                this.transferTypeField = value;
            }
        }

        [XmlAttribute()]
        public string TenderID
        {
            get
            {
                return this.tenderIDField;
            }
            set
            {
                this.tenderIDField = value;
            }
        }

        [XmlAttribute()]
        public string TenderName
        {
            get
            {
                return this.tenderNameField;
            }
            set
            {
                this.tenderNameField = value;
            }
        }

        [XmlAttribute()]
        public decimal FaceValue
        {
            get
            {
                return this.faceValueField;
            }
            set
            {
                this.faceValueField = value;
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
