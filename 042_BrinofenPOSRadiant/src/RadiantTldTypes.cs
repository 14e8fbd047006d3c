namespace Brinofen.POS.Radiant
{
    // Lighthouse TLD export codes read by RadiantTransactionRecords, TransactionsXML and
    // RadiantPunch. Where the RPOS export (part 061) names the same event, the code is the one it
    // uses (e.g. sales 10190, final pick-up 10337, stored value card item 20, as
    // RadiantTransactionExport.cs also tests); the other members are numbered here. The member
    // name is the text EnumUtils.GetClassName writes into the rows.
    #region Enum...
    public enum TransactionType : short
    {
        END_OF_DAY_EVENT = 10157,
        PAID_IN = 10187,
        OPERATOR_STATUS_EVENT = 10188,
        COMPLETED_EXPORT = 10190,
        NO_SALE = 10191,
        PAID_OUT = 10194,
        CLOCK_IN_EVENT = 10195,
        CLOCK_OUT_EVENT = 10196,
        DROP = 10197,
        CASH_FILL = 10200,
        END_OF_SHIFT_EVENT = 10225,
        START_BREAK_EVENT = 10231,
        END_BREAK_EVENT = 10232,
        DECLARED_TIPS_EVENT = 10302,
        AUDIT_DROP = 10337,
        PRODUCT_WASTE = 10370,
        SUSPENDED_BY_TERMINAL = 10901,
        FLOATING_STORE_TRANSACTION,
        PRODUCT_USAGE,
        OPEN_DRAWER,
        NO_SALE_EVENT,
        CLOSE_FOR_BREAK_EVENT,
        OPEN_AFTER_BREAK_EVENT,
        STRAND_TRANSACTIONS_EVENT,
        ENTER_PRE_PRODUCTION_COUNT,
        ENTER_POST_PRODUCTION_COUNT,
        INVENTORY_PRODUCTION_COUNT,
        TimeAndAttendance_ClockIn,
        TimeAndAttendance_ClockOut,
        TimeAndAttendance_LunchIn,
        TimeAndAttendance_LunchOut,
        TimeAndAttendance_JobStart,
        TimeAndAttendance_JobEnd
    }

    public enum TransactionDetailType : short
    {
        DISCOUNT = 10104,
        SMART_COMBO = 10106,
        CONDIMENT = 10107,
        POS_DISCOUNT = 10108,
        PLU_ITEM_FIXED_PRICE = 10109,
        TENDER = 10118,
        COUPON = 10125,
        STORE_COUPON = 10126,
        SURCHARGE = 10167,
        PLU_ITEM_OPEN_PRICE = 10901,
        MODIFIER_ITEM,
        PLU_LOOKUP,
        LOYALTY_LOOKUP,
        QUALIFIED_ITEM,
        COUPON_TAX,
        STORE_PAYOUT,
        REFUND_DUE,
        SMART_COMBO_DISCOUNT,
        SMART_COMBO_SURCHARGE,
        CUSTOMER_SURCHARGE,
        TENDER_RETURN,
        DELIVERY,
        PROSPERO_DESC,
        PROSPERO_PO_NUM,
        PROSPERO_MESSAGE,
        ERROR_DROP
    }

    /// <summary>qualified_item_type of a detail line.</summary>
    public enum ItemType
    {
        GiftCard = 20,
        GiftCardReloadItem = 28,
        DonationItem = 50,
        CustomerDeposit,
        GiftCardIssueOrRegister,
        MovementItem,
        TerminalToTerminalTransferOut,
        TerminalToTerminalTransferIn,
        PaidInOutItem,
        OfflineGiftCardAdjustItem,
        OfflineGiftCardTransferItem
    }

    /// <summary>tender_type_id of a tender line.</summary>
    public enum TenderType : short
    {
        Cash = 1,
        Check = 2,
        CreditDebit = 3,
        Foreign = 4,
        Coupon = 6,
        EmvEft = 7,
        RefundDue = 8
    }

    /// <summary>item_id of a tender line, beside its TenderType.</summary>
    public enum DefaultTender
    {
        Creditcard = 1,
        GiftCard,
        DelayTender,
        DelayFinal
    }

    /// <summary>status of an OPERATOR_STATUS_EVENT header.</summary>
    public enum OperatorStatus : short
    {
        SignIn = 3,
        SignOut = 4,
        ForcedSignOut = 5,
        SignInFailure = 6
    }

    /// <summary>subevent_id of a PRODUCT_WASTE or PRODUCT_USAGE header.</summary>
    public enum AdjustmentType
    {
        WasteProduct = 1,
        WasteAndSampling,
        WholeProductSampling,
        DistributionSampling
    }

    /// <summary>item_canceled of a detail line.</summary>
    public enum ItemRecordStatus
    {
        Normal = 0,
        Void = 1
    }

    /// <summary>sub_event_id of a DELIVERY or PROSPERO detail line.</summary>
    public enum DeliveryDetailType : short
    {
        DeliveryAddressType = 1,
        TrueOffsiteShip
    }

    /// <summary>sub_event_id of a LOYALTY_LOOKUP detail line.</summary>
    public enum LoyaltyLookupType
    {
        LOYALTY_CARD_ID = 1
    }

    /// <summary>Header event_id of a partial end of day.</summary>
    public enum Events
    {
        PartialEod = 10950
    }

    /// <summary>Synced value of a row the server has taken.</summary>
    public enum POSStates
    {
        Acknowledged = 1
    }
    #endregion
}
