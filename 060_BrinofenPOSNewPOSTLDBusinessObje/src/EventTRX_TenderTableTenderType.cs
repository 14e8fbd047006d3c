using System.Xml.Serialization;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [XmlType(AnonymousType = true)]
    public class EventTRX_TenderTableTenderType
    {

        private string tenderIdField;

        private string tenderFiscalIndexField;

        private string tenderNameField;

        private EventTRX_TenderTableTenderTypeTenderCategory tenderCategoryField;

        private string taxOptionField;

        private decimal defaultSkimLimitField;

        private decimal defaultHaloLimitField;

        private string subtotalOptionField;

        private decimal currencyDecimalsField;

        private EventTRX_TenderTableTenderTypeTenderFlags tenderFlagsField;

        private EventTRX_TenderTableTenderTypeTenderChange tenderChangeField;

        private EventTRX_TenderTableTenderTypeCreditSales creditSalesField;

        private EventTRX_TenderTableTenderTypeElectronicPayment electronicPaymentField;

        private EventTRX_TenderTableTenderTypeOtherPayment otherPaymentField;

        private EventTRX_TenderTableTenderTypeGiftCoupon giftCouponField;

        private EventTRX_TenderTableTenderTypeBOG bOGField;

        private EventTRX_TenderTableTenderTypeForeignCurrency foreignCurrencyField;

        public string TenderId
        {
            get
            {
                return this.tenderIdField;
            }
            set
            {
                this.tenderIdField = value;
            }
        }

        public string TenderFiscalIndex
        {
            get
            {
                return this.tenderFiscalIndexField;
            }
            set
            {
                this.tenderFiscalIndexField = value;
            }
        }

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

        public EventTRX_TenderTableTenderTypeTenderCategory TenderCategory
        {
            get
            {
                return this.tenderCategoryField;
            }
            set
            {
                this.tenderCategoryField = value;
            }
        }

        public string TaxOption
        {
            get
            {
                return this.taxOptionField;
            }
            set
            {
                this.taxOptionField = value;
            }
        }

        public decimal DefaultSkimLimit
        {
            get
            {
                return this.defaultSkimLimitField;
            }
            set
            {
                this.defaultSkimLimitField = value;
            }
        }

        public decimal DefaultHaloLimit
        {
            get
            {
                return this.defaultHaloLimitField;
            }
            set
            {
                this.defaultHaloLimitField = value;
            }
        }

        public string SubtotalOption
        {
            get
            {
                return this.subtotalOptionField;
            }
            set
            {
                this.subtotalOptionField = value;
            }
        }

        public decimal CurrencyDecimals
        {
            get
            {
                return this.currencyDecimalsField;
            }
            set
            {
                this.currencyDecimalsField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeTenderFlags TenderFlags
        {
            get
            {
                return this.tenderFlagsField;
            }
            set
            {
                this.tenderFlagsField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeTenderChange TenderChange
        {
            get
            {
                return this.tenderChangeField;
            }
            set
            {
                this.tenderChangeField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeCreditSales CreditSales
        {
            get
            {
                return this.creditSalesField;
            }
            set
            {
                this.creditSalesField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeElectronicPayment ElectronicPayment
        {
            get
            {
                return this.electronicPaymentField;
            }
            set
            {
                this.electronicPaymentField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeOtherPayment OtherPayment
        {
            get
            {
                return this.otherPaymentField;
            }
            set
            {
                this.otherPaymentField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeGiftCoupon GiftCoupon
        {
            get
            {
                return this.giftCouponField;
            }
            set
            {
                this.giftCouponField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeBOG BOG
        {
            get
            {
                return this.bOGField;
            }
            set
            {
                this.bOGField = value;
            }
        }

        public EventTRX_TenderTableTenderTypeForeignCurrency ForeignCurrency
        {
            get
            {
                return this.foreignCurrencyField;
            }
            set
            {
                this.foreignCurrencyField = value;
            }
        }
    }
}
