using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_RefundByAmount
    {

        private string operTypeField;

        private EventTRX_RefundByAmountTransferType transferTypeField;

        private bool transferTypeFieldSpecified;

        private string tenderIDField;

        private string tenderNameField;

        private decimal faceValueField;

        private bool faceValueFieldSpecified;

        private decimal amountField;

        private bool amountFieldSpecified;

        private string refundReasonField;

        [XmlAttribute()]
        public string OperType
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
        public EventTRX_RefundByAmountTransferType TransferType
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

        [XmlIgnore()]
        public bool TransferTypeSpecified
        {
            get
            {
                return this.transferTypeFieldSpecified;
            }
            set
            {
                this.transferTypeFieldSpecified = value;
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

        [XmlIgnore()]
        public bool FaceValueSpecified
        {
            get
            {
                return this.faceValueFieldSpecified;
            }
            set
            {
                this.faceValueFieldSpecified = value;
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

        [XmlAttribute()]
        public string refundReason
        {
            get
            {
                return this.refundReasonField;
            }
            set
            {
                this.refundReasonField = value;
            }
        }
    }
}
