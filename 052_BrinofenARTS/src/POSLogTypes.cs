/*
 * Declares the POSLog document, control and summary types for XmlSerializer, all in the IXRetail
 * namespace. A class with no members maps no content, so its element is read but its children are
 * ignored. Items2ChoiceType, ItemsChoiceType2 and ItemsChoiceType3 are marked IncludeInSchema =
 * false, which keeps them out of a generated schema. As choice identifiers they record, for each
 * item, which element a value came from, so each member must spell an element's local name
 * exactly, case included.
 */
namespace Brinofen.ARTS
{
    using System;
    using System.Xml.Serialization;

    // POSLog document, control and summary types that the model names: only what the readers use.

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogBatch
    {
        /// <remarks/>
        public string BatchID { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTransactionPOSLogDateTime : DateTimeCommonData
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTotals
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTransactionLink
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogActivitySummary
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogTillSummary
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogWorkstationSummary
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogFoodServiceTransactionSpecialCouponEnd
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCPriceChangeItemID
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCPriceChangeOldPrice
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCPriceChangeNewPrice
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCPriceChangeOldQuantity
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCPriceChangeNewQuantity
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCInvalidSignonOperator
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCInvalidSignonReasonCode
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCReceiptRePrintTransactionLink
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class POSLogCReceiptRePrintCustomer
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class BusinessUnitComplexTypeUnitID
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class BusinessUnitComplexTypeAddress
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class BusinessUnitComplexTypeTelephone
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class LoyaltyRedemptionFailureTypeAmount
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class LoyaltyRedemptionFailureTypeCustomer
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class LoyaltyRedemptionFailureTypeReasonCode
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/", IncludeInSchema = false)]
    public enum Items2ChoiceType
    {
        /// <summary>
        /// BeginDateTime is 0, the enum's default, so an identifier slot that is never set reads as
        /// BeginDateTime.
        /// </summary>
        BeginDateTime,
        BusinessDayDate,
        EndDateTime,
        POSLogDateTime,
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/", IncludeInSchema = false)]
    public enum ItemsChoiceType2
    {
        /// <summary>
        /// The XmlEnum text "##any:" stands for any element. With an XmlAnyElement member beside
        /// the choice, elements that the other members do not name are kept under Item rather than
        /// dropped. Item is also the value 0, so an unset identifier reads as Item.
        /// </summary>
        [XmlEnum("##any:")]
        Item,
        /// <summary>
        /// From here on, no member has an XmlEnum override, so each name is matched against the
        /// element's local name. Renaming a member, even only its case as in OperatorUnLock,
        /// changes which element it matches.
        /// </summary>
        ApplicationEvent,
        AutoSignoff,
        BadPassword,
        BusinessEOD,
        BusinessSOD,
        DayPartEnd,
        DayPartStart,
        DeviceOff,
        DeviceOn,
        DeviceStatus,
        DrawerLimitExceeded,
        EndOfLog,
        Heartbeat,
        InvalidSignon,
        LogEvent,
        LoyaltyRedemptionFailure,
        NoSale,
        OSShutdown,
        OperatorLock,
        OperatorSignOff,
        OperatorSignOn,
        OperatorUnLock,
        POSEOD,
        POSRestart,
        POSSOD,
        POSShutdown,
        POSStartup,
        PasswordAuthorization,
        PasswordChange,
        PostVoid,
        PriceChange,
        PrintDispatchDocket,
        ReceiptReprint,
        Refund,
        SetCashierMode,
        ShiftEnd,
        ShiftStart,
        StoredValueFund,
        SuspendDelete,
        TillEOD,
        TillMovement,
        TillSOD,
        /// <summary>
        /// PostVoid, Refund, TransactionVoid and Void are separate names. An element is identified
        /// only by its exact spelling, and none of these stands in for another.
        /// </summary>
        TransactionVoid,
        UnauthorizedOpen,
        Void,
        /// <summary>
        /// Members take their values by position, so inserting one mid-list renumbers every member
        /// after it; code that stores or compares the numbers rather than the names would then read
        /// different members.
        /// </summary>
        Voucher,
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/", IncludeInSchema = false)]
    public enum ItemsChoiceType3
    {
        /// <summary>
        /// As in ItemsChoiceType2, Item carries "##any:" and is the value 0, so for this choice it
        /// catches elements not named below and is what an unset identifier reads as.
        /// </summary>
        [XmlEnum("##any:")]
        Item,
        CheckInTime,
        CheckOutTime,
        EndOfRecall,
        FlushGrillPrintout,
        OrderBumped,
        OrderTime,
        PrintPickList,
        ServeTime,
        SpecialCouponEnd,
        StartupSaleRecovery,
        StartupSaleRecoveryError,
        /// <summary>
        /// StoreOrder is the highest value here, 12, counting from Item at 0.
        /// </summary>
        StoreOrder,
    }
}
