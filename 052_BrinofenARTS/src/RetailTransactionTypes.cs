namespace Brinofen.ARTS
{
    using System;
    using System.Xml.Serialization;

    // RetailTransaction line item types that the model names: only what the readers use.

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionSale : RetailTransactionItem
    {
    }

    /// <summary>
    /// A condiment or modifier of a sold item.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class ItemType : RetailTransactionItem
    {
        /// <remarks/>
        [XmlAttribute]
        public string Action { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionReturn : RetailTransactionItem
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionSaleForDelivery : RetailTransactionItem
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionSaleForPickup : RetailTransactionItem
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionRainCheck : RetailTransactionItem
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionPreviousCustomerOrder : RetailTransactionItem
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class StoredValueFundType : RetailTransactionItem
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionPOSIdentity
    {
        /// <remarks/>
        public string POSItemID { get; set; }
    }

    /// <summary>
    /// A combo (kit) of an item: its member sales.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionKit
    {
        /// <remarks/>
        [XmlElement("Member")]
        public RetailTransactionKitMember[] Member { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionKitMember
    {
        /// <remarks/>
        public ulong SequenceNumber { get; set; }

        /// <remarks/>
        [XmlElement("Sale", typeof(RetailTransactionSale))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailPriceModifierType
    {
        /// <remarks/>
        public ulong SequenceNumber { get; set; }

        /// <remarks/>
        [XmlElement("Amount", typeof(RetailPriceModifierTypeAmount))]
        public object Item { get; set; }

        /// <remarks/>
        public string ReasonCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailPriceModifierTypeAmount
    {
        /// <remarks/>
        [XmlText]
        public decimal Value { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionTax
    {
        /// <remarks/>
        public AmountCommonData Amount { get; set; }

        /// <remarks/>
        public string Reason { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class ItemTaxType : RetailTransactionTax
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionDiscount
    {
        /// <remarks/>
        public AmountCommonData Amount { get; set; }

        /// <remarks/>
        [XmlElement("PriceDerivationRule")]
        public RetailTransactionDiscountPriceDerivationRule[] PriceDerivationRule { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionDiscountPriceDerivationRule
    {
        /// <remarks/>
        public ReasonCodeCommonData ReasonCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionTotal
    {
        /// <remarks/>
        [XmlAttribute]
        public string TotalType { get; set; }

        /// <remarks/>
        [XmlText]
        public decimal Value { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionFoodservice
    {
        /// <remarks/>
        [XmlAttribute]
        public string DestinationType { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionCustomer
    {
        /// <remarks/>
        [XmlElement("Worker", typeof(RetailTransactionCustomerWorker))]
        public object Item1 { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionCustomerWorker
    {
        /// <remarks/>
        public string WorkerID { get; set; }

        /// <remarks/>
        public NameCommonData Name { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionAssociate
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionApproval
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionModification
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionVoid
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionGiftCertificate
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionPaymentOnAccount
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionLoyaltyReward
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionLoyaltyRedemption
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionDepositType
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionPointsType
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionRetrospectiveLoyaltyType
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionAddress
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionCourier
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionDeliveryShippingFee
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionDeliveryReceivingBusinessUnit
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionItemItemID
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionItemServicePointID
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionItemLoyaltyAccount
    {
    }
}
