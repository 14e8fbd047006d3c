/*
 * Maps the tender parts of ARTS POSLog XML for XmlSerializer. It covers a retail transaction's
 * tender, with its type attributes, amount, card, gift card or voucher detail, authorizations and
 * reason. It also covers tender control transactions such as paid in, paid out, loan and pickup.
 * RetailTransactionTender.Items holds one object per CreditDebit, GiftCard or Voucher element,
 * told apart by runtime type, while POSLogTenderControlTransaction.Items is paired index by index
 * with its ItemsElementName identifiers. AuthorizationDateTimeSpecified is set only when that
 * element is present; otherwise AuthorizationDateTime keeps DateTime's default. TenderGiftCard.Any
 * collects the child elements that no member names.
 */
namespace Brinofen.ARTS
{
    using System;
    using System.Xml;
    using System.Xml.Serialization;

    // Tender and tender control types that the model names: only what the readers use.

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionTender
    {
        /// <remarks/>
        [XmlAttribute]
        public string TenderType { get; set; }

        /// <remarks/>
        [XmlAttribute]
        public string SubTenderType { get; set; }

        /// <remarks/>
        public AmountCommonData Amount { get; set; }

        /// <remarks/>
        [XmlElement("CreditDebit", typeof(TenderCreditDebit))]
        [XmlElement("GiftCard", typeof(TenderGiftCard))]
        [XmlElement("Voucher", typeof(TenderVoucher))]
        public object[] Items { get; set; }

        /// <remarks/>
        [XmlElement("Authorization")]
        public TenderAuthorization[] Authorization { get; set; }

        /// <remarks/>
        public string ReasonCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class TenderAuthorization
    {
        /// <remarks/>
        public AmountCommonData RequestedAmount { get; set; }

        /// <remarks/>
        public string AuthorizationCode { get; set; }

        /// <remarks/>
        public string ReferenceNumber { get; set; }

        /// <remarks/>
        public string AuthorizationMethod { get; set; }

        /// <remarks/>
        public DateTime AuthorizationDateTime { get; set; }

        /// <remarks/>
        [XmlIgnore]
        public bool AuthorizationDateTimeSpecified { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class TenderCreditDebit
    {
        /// <remarks/>
        [XmlAttribute]
        public string CardType { get; set; }

        /// <remarks/>
        [XmlAttribute]
        public string TypeCode { get; set; }

        /// <remarks/>
        public TenderCreditDebitPrimaryAccountNumber PrimaryAccountNumber { get; set; }

        /// <remarks/>
        public string CardHolderName { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class TenderCreditDebitPrimaryAccountNumber
    {
        /// <remarks/>
        [XmlText]
        public string Value { get; set; }
    }

    /// <summary>
    /// A gift card tender; as a line item (SaleOfGiftCard) its sale details come in Any.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class TenderGiftCard
    {
        /// <remarks/>
        public string CardNumber { get; set; }

        /// <remarks/>
        public TenderAuthorization Authorization { get; set; }

        /// <remarks/>
        [XmlAnyElement]
        public XmlElement[] Any { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class TenderVoucher
    {
        /// <remarks/>
        public string SerialNumber { get; set; }

        /// <remarks/>
        public AmountCommonData UnspentAmount { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTenderControlTransaction
    {
        /// <remarks/>
        public OperatorCommonData OperatorID { get; set; }

        /// <remarks/>
        [XmlElement("PaidIn", typeof(POSLogTCPaidInType))]
        [XmlElement("PaidOut", typeof(POSLogTCPaidOutType))]
        [XmlElement("TenderLoan", typeof(POSLogTCTenderLoan))]
        [XmlElement("TenderPickup", typeof(POSLogTCTenderPickup))]
        [XmlElement("TillOperatorAssignment", typeof(POSLogCPOSSession))]
        [XmlElement("TillSettle", typeof(POSLogTCSettle))]
        [XmlChoiceIdentifier("ItemsElementName")]
        public object[] Items { get; set; }

        /// <remarks/>
        [XmlElement("ItemsElementName")]
        [XmlIgnore]
        public ItemsChoiceType4[] ItemsElementName { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/", IncludeInSchema = false)]
    public enum ItemsChoiceType4
    {
        /// <summary>
        /// PaidIn pairs with a POSLogTCPaidInType in Items at the same index. For example, a
        /// control transaction with a PaidIn element then a TenderLoan element reads as Items =
        /// [POSLogTCPaidInType, POSLogTCTenderLoan] and ItemsElementName = [PaidIn, TenderLoan].
        /// PaidIn is also 0, so an identifier array that is created but never filled holds PaidIn
        /// in every slot.
        /// </summary>
        PaidIn,
        /// <summary>
        /// PaidOut pairs with POSLogTCPaidOutType, which has the same Amount, Reason and
        /// AccountLedgerCode members as the paid-in type, so only the identifier or the runtime
        /// type tells a paid out from a paid in.
        /// </summary>
        PaidOut,
        /// <summary>
        /// TenderLoan pairs with POSLogTCTenderLoan; its Totals array takes one entry per Totals
        /// element and stays null when there are none.
        /// </summary>
        TenderLoan,
        /// <summary>
        /// TenderPickup pairs with POSLogTCTenderPickup, which adds ReasonCode to the Totals and
        /// TypeCode that a loan also has.
        /// </summary>
        TenderPickup,
        /// <summary>
        /// TillOperatorAssignment is the element name, while the item it identifies is a
        /// POSLogCPOSSession, so the member name follows the element, not the class.
        /// </summary>
        TillOperatorAssignment,
        /// <summary>
        /// TillSettle pairs with POSLogTCSettle. When serializing, each Items entry needs an
        /// identifier at the same index that names the element declared for its type; a missing or
        /// mismatched identifier makes XmlSerializer fail.
        /// </summary>
        TillSettle,
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTCTenderLoan
    {
        /// <remarks/>
        [XmlElement("Totals")]
        public POSLogTCTenderLedgerTotals[] Totals { get; set; }

        /// <remarks/>
        [XmlAttribute]
        public string TypeCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTCTenderPickup
    {
        /// <remarks/>
        [XmlElement("Totals")]
        public POSLogTCTenderLedgerTotals[] Totals { get; set; }

        /// <remarks/>
        public string ReasonCode { get; set; }

        /// <remarks/>
        [XmlAttribute]
        public string TypeCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTCPaidInType
    {
        /// <remarks/>
        public AmountCommonData Amount { get; set; }

        /// <remarks/>
        public ReasonCodeCommonData Reason { get; set; }

        /// <remarks/>
        public POSLogTCAccountLedgerCode AccountLedgerCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTCPaidOutType
    {
        /// <remarks/>
        public AmountCommonData Amount { get; set; }

        /// <remarks/>
        public ReasonCodeCommonData Reason { get; set; }

        /// <remarks/>
        public POSLogTCAccountLedgerCode AccountLedgerCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTCAccountLedgerCode
    {
        /// <remarks/>
        [XmlAttribute]
        public string TypeCode { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTCTenderTotal
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTCStoredValueFund : StoredValueFundType
    {
    }
}
