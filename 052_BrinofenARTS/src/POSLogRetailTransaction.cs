namespace Brinofen.ARTS
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Xml;
    using System.Xml.Serialization;

    [Serializable]
    [XmlInclude(typeof(POSLogCustomerOrderTransaction))]
    [GeneratedCode("xsd", "4.0.30319.1")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogRetailTransaction
    {
        private string specialOrderNumberField;

        private bool managerApprovalField;

        private bool managerApprovalFieldSpecified;

        private DateTime receiptDateTimeField;

        private bool receiptDateTimeFieldSpecified;

        private string transactionCountField;

        private string itemCountField;

        private RetailPriceModifierType[] priceDerivationResultField;

        private OfficialBillType officialBillField;

        private RetailTransactionLineItem[] lineItemField;

        private RetailTransactionTotal[] totalField;

        private RetailTransactionRestrictionValidation[] restrictionValidationField;

        private RetailTransactionDelivery deliveryField;

        private RetailTransactionPickup pickupField;

        private RetailTransactionCustomer[] customerField;

        private LoyaltyAccountCommonData loyaltyAccountField;

        private RetailTransactionAssociate[] associateField;

        private RetailTransactionFoodservice hospitalityField;

        private RetailTransactionFoodservice foodserviceField;

        private POSLogTransactionLink transactionLinkField;

        private string reasonField;

        private System.Xml.XmlElement[] anyField;

        private string typeCodeField;

        private string transactionStatusField;

        private bool outsideSalesFlagField;

        private bool overringFlagField;

        private bool splitCheckFlagField;

        /// <remarks/>
        public string GetPOSServiceType()
        {
            var posServiceType = string.Empty;
            if (Any != null)
            {
                foreach (var xmlEle in Any)
                {
                    if (xmlEle.Prefix == "Brinofen" && xmlEle.NamespaceURI == "MxExtensions" && xmlEle.LocalName == "POSServiceType")
                    {
                        posServiceType = xmlEle.InnerText;
                        break;
                    }
                }
            }
            return posServiceType;
        }

        public bool IsRefund
        {
            get
            {
                return string.Equals(TransactionStatus, Brinofen.ARTS.TransactionStatus.PostVoided.ToString(), StringComparison.CurrentCultureIgnoreCase);
            }
        }


        public bool IsCancel
        {
            get
            {
                return string.Equals(TransactionStatus, Brinofen.ARTS.TransactionStatus.Canceled.ToString(), StringComparison.CurrentCultureIgnoreCase);
            }
        }

        public POSLogRetailTransaction()
        {
            this.typeCodeField = "Transaction";
            this.transactionStatusField = "";
            this.outsideSalesFlagField = false;
            this.overringFlagField = false;
            this.splitCheckFlagField = false;
        }

        /// <remarks/>
        public string SpecialOrderNumber
        {
            get { return this.specialOrderNumberField; }
            set { this.specialOrderNumberField = value; }
        }

        /// <remarks/>
        public bool ManagerApproval
        {
            get { return this.managerApprovalField; }
            set { this.managerApprovalField = value; }
        }

        /// <remarks/>
        [XmlIgnore]
        public bool ManagerApprovalSpecified
        {
            get { return this.managerApprovalFieldSpecified; }
            set { this.managerApprovalFieldSpecified = value; }
        }

        /// <remarks/>
        public DateTime ReceiptDateTime
        {
            get { return this.receiptDateTimeField; }
            set { this.receiptDateTimeField = value; }
        }

        /// <remarks/>
        [XmlIgnore]
        public bool ReceiptDateTimeSpecified
        {
            get { return this.receiptDateTimeFieldSpecified; }
            set { this.receiptDateTimeFieldSpecified = value; }
        }

        /// <remarks/>
        [XmlElement(DataType = "nonNegativeInteger")]
        public string TransactionCount
        {
            get { return this.transactionCountField; }
            set { this.transactionCountField = value; }
        }

        /// <remarks/>
        [XmlElement(DataType = "nonNegativeInteger")]
        public string ItemCount
        {
            get { return this.itemCountField; }
            set { this.itemCountField = value; }
        }

        /// <remarks/>
        [XmlElement("PriceDerivationResult")]
        public RetailPriceModifierType[] PriceDerivationResult
        {
            get { return this.priceDerivationResultField; }
            set { this.priceDerivationResultField = value; }
        }

        /// <remarks/>
        public OfficialBillType OfficialBill
        {
            get { return this.officialBillField; }
            set { this.officialBillField = value; }
        }

        /// <remarks/>
        [XmlElement("LineItem")]
        public RetailTransactionLineItem[] LineItem
        {
            get { return this.lineItemField; }
            set { this.lineItemField = value; }
        }

        /// <remarks/>
        [XmlElement("Total")]
        public RetailTransactionTotal[] Total
        {
            get { return this.totalField; }
            set { this.totalField = value; }
        }

        /// <remarks/>
        [XmlElement("RestrictionValidation")]
        public RetailTransactionRestrictionValidation[] RestrictionValidation
        {
            get { return this.restrictionValidationField; }
            set { this.restrictionValidationField = value; }
        }

        /// <remarks/>
        public RetailTransactionDelivery Delivery
        {
            get { return this.deliveryField; }
            set { this.deliveryField = value; }
        }

        /// <remarks/>
        public RetailTransactionPickup Pickup
        {
            get { return this.pickupField; }
            set { this.pickupField = value; }
        }

        /// <remarks/>
        [XmlElement("Customer")]
        public RetailTransactionCustomer[] Customer
        {
            get { return this.customerField; }
            set { this.customerField = value; }
        }

        /// <remarks/>
        public LoyaltyAccountCommonData LoyaltyAccount
        {
            get { return this.loyaltyAccountField; }
            set { this.loyaltyAccountField = value; }
        }

        /// <remarks/>
        [XmlElement("Associate")]
        public RetailTransactionAssociate[] Associate
        {
            get { return this.associateField; }
            set { this.associateField = value; }
        }

        /// <remarks/>
        public RetailTransactionFoodservice Hospitality
        {
            get { return this.hospitalityField; }
            set { this.hospitalityField = value; }
        }

        /// <remarks/>
        public RetailTransactionFoodservice Foodservice
        {
            get { return this.foodserviceField; }
            set { this.foodserviceField = value; }
        }

        /// <remarks/>
        public POSLogTransactionLink TransactionLink
        {
            get { return this.transactionLinkField; }
            set { this.transactionLinkField = value; }
        }

        /// <remarks/>
        public string Reason
        {
            get { return this.reasonField; }
            set { this.reasonField = value; }
        }

        /// <remarks/>
        [XmlAnyElement]
        public System.Xml.XmlElement[] Any
        {
            get { return this.anyField; }
            set { this.anyField = value; }
        }

        /// <remarks/>
        [XmlAttribute]
        [DefaultValue("Transaction")]
        public string TypeCode
        {
            get { return this.typeCodeField; }
            set { this.typeCodeField = value; }
        }

        /// <remarks/>
        [XmlAttribute]
        public string TransactionStatus
        {
            get { return this.transactionStatusField; }
            set { this.transactionStatusField = value; }
        }

        /// <remarks/>
        [XmlAttribute]
        [DefaultValue(false)]
        public bool OutsideSalesFlag
        {
            get { return this.outsideSalesFlagField; }
            set { this.outsideSalesFlagField = value; }
        }

        /// <remarks/>
        [XmlAttribute]
        [DefaultValue(false)]
        public bool OverringFlag
        {
            get { return this.overringFlagField; }
            set { this.overringFlagField = value; }
        }

        /// <remarks/>
        [XmlAttribute]
        [DefaultValue(false)]
        public bool SplitCheckFlag
        {
            get { return this.splitCheckFlagField; }
            set { this.splitCheckFlagField = value; }
        }
    }
}
