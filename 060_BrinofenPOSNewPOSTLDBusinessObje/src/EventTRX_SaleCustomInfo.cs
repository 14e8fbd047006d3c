using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_SaleCustomInfo
    {

        private string customerIdField;

        private string customerNicknameField;

        private string executePaymentDTField;

        private string cancelPaymentDTField;

        private string orderIdField;

        private bool isPaidMobileOrderField;

        private bool isPaidMobileOrderFieldSpecified;

        private string checkInDataField;

        [XmlAttribute(DataType = "integer")]
        public string customerId
        {
            get
            {
                return this.customerIdField;
            }
            set
            {
                this.customerIdField = value;
            }
        }

        [XmlAttribute()]
        public string CustomerNickname
        {
            get
            {
                return this.customerNicknameField;
            }
            set
            {
                this.customerNicknameField = value;
            }
        }

        [XmlAttribute()]
        public string ExecutePaymentDT
        {
            get
            {
                return this.executePaymentDTField;
            }
            set
            {
                this.executePaymentDTField = value;
            }
        }

        [XmlAttribute()]
        public string CancelPaymentDT
        {
            get
            {
                return this.cancelPaymentDTField;
            }
            set
            {
                this.cancelPaymentDTField = value;
            }
        }

        [XmlAttribute(DataType = "integer")]
        public string OrderId
        {
            get
            {
                return this.orderIdField;
            }
            set
            {
                this.orderIdField = value;
            }
        }

        [XmlAttribute()]
        public bool isPaidMobileOrder
        {
            get
            {
                return this.isPaidMobileOrderField;
            }
            set
            {
                this.isPaidMobileOrderField = value;
            }
        }

        [XmlIgnore()]
        public bool isPaidMobileOrderSpecified
        {
            get
            {
                return this.isPaidMobileOrderFieldSpecified;
            }
            set
            {
                this.isPaidMobileOrderFieldSpecified = value;
            }
        }

        [XmlAttribute(DataType = "integer")]
        public string checkInData
        {
            get
            {
                return this.checkInDataField;
            }
            set
            {
                this.checkInDataField = value;
            }
        }
    }
}
