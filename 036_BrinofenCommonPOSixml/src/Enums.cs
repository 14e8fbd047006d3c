/*
 * Defines short-backed subtype codes for alert, control, financial and fuel-event sales records.
 * Each member carries an EnumClassName string, and in every case here that string equals the
 * member's own name. POSixmlBase passes members to EnumUtils<T>.GetClassName and stores the
 * returned text in RecordSubType, and sometimes in PLUCode or SubTypeDescription, of the records
 * it builds. Those records therefore hold the text GetClassName returns, not the member's number.
 * Every number is assigned explicitly, so reordering members leaves their values unchanged.
 */
using RENVATEC.Utilities;

namespace Brinofen.Common.POSixml
{
    /// <summary>
    /// Three severity levels numbered 0 to 2, stored as short.
    /// </summary>
    public enum AlertRecordSubType : short
    {
        /// <summary>
        /// The attribute text and the member name must change together to keep matching; nothing
        /// ties them to each other automatically.
        /// </summary>
        [EnumClassName("Information")]
        Information = 0,

        [EnumClassName("Warning")]
        Warning = 1,

        [EnumClassName("Error")]
        Error = 2
    }
    /// <summary>
    /// Values run without gaps from 0 to 20. POSixmlBase uses OperatorShift for a check's shift
    /// record and DayClose for both the subtype and the SubTypeDescription of the end-of-day
    /// records.
    /// </summary>
    public enum ControlRecordSubType : short
    {
        [EnumClassName("CashierOpen")]
        CashierOpen = 0,
        [EnumClassName("CashierClose")]
        CashierClose = 1,
        [EnumClassName("RegisterClose")]
        RegisterClose = 2,
        [EnumClassName("DayOpen")]
        DayOpen = 3,
        [EnumClassName("DayClose")]
        DayClose = 4,
        [EnumClassName("NoSale")]
        NoSale = 5,
        [EnumClassName("ServerOpen")]
        ServerOpen = 6,
        [EnumClassName("ServerClose")]
        ServerClose = 7,
        [EnumClassName("CashierSignedOn")]
        CashierSignedOn = 8,
        [EnumClassName("CashierSignedOff")]
        CashierSignedOff = 9,
        [EnumClassName("ServerSignedOn")]
        ServerSignedOn = 10,
        [EnumClassName("ServerSignedOff")]
        ServerSignedOff = 11,
        [EnumClassName("ShiftClose")]
        ShiftClose = 12,
        [EnumClassName("BatchTran")]
        BatchTran = 13,
        [EnumClassName("SecurityOverride")]
        SecurityOverride = 14,
        /// <summary>
        /// In ProcessCheck this text also goes into PLUCode, so renaming it changes two fields of
        /// the shift record.
        /// </summary>
        [EnumClassName("OperatorShift")]
        OperatorShift = 15,
        [EnumClassName("ShiftOpen")]
        ShiftOpen = 16,
        [EnumClassName("RegisterOpen")]
        RegisterOpen = 17,
        [EnumClassName("FinalPickup")]
        FinalPickup = 18,
        [EnumClassName("ShiftValidate")]
        ShiftValidate = 19,
        [EnumClassName("OnAccountCustomer")]
        OnAccountCustomer = 20
    }
    /// <summary>
    /// Only some of these subtypes are produced by this export; the end-of-day validation record
    /// also takes ChecksumSummary from here.
    /// </summary>
    public enum FinancialRecordSubType : short
    {
        /// <summary>
        /// Values run without gaps from 0 to 53. Inserting a member and renumbering the rest would
        /// change the number of every member after it.
        /// </summary>
        [EnumClassName("Discount")]
        Discount = 0,
        [EnumClassName("Free")]
        Free = 1,
        [EnumClassName("Compliments")]
        Compliments = 2,
        [EnumClassName("Promo")]
        Promo = 3,
        /// <summary>
        /// GetPayment uses this subtype both for tenders and for the extra cash-paid-out line it
        /// adds.
        /// </summary>
        [EnumClassName("Payment")]
        Payment = 4,
        [EnumClassName("Rounding")]
        Rounding = 5,
        /// <summary>
        /// One Tax record is written per tax entry of a check, with the tax amount signed by the
        /// order sign.
        /// </summary>
        [EnumClassName("Tax")]
        Tax = 6,
        /// <summary>
        /// Refund checks and overring checks both map here. The two are told apart only by PLUCode
        /// "REFUND" or "OVERRING".
        /// </summary>
        [EnumClassName("Refunds")]
        Refunds = 7,
        [EnumClassName("ItemVoid")]
        ItemVoid = 8,
        [EnumClassName("Tips")]
        Tips = 9,
        [EnumClassName("Training")]
        Training = 10,
        [EnumClassName("Waste")]
        Waste = 11,
        [EnumClassName("DeletionBefore")]
        DeletionBefore = 12,
        [EnumClassName("DeletionAfter")]
        DeletionAfter = 13,
        /// <summary>
        /// Used with the party size as the count and a zero amount.
        /// </summary>
        [EnumClassName("Covers")]
        Covers = 14,
        [EnumClassName("DrawerSkim")]
        DrawerSkim = 15,
        [EnumClassName("PaidOut")]
        PaidOut = 16,
        [EnumClassName("PaidIn")]
        PaidIn = 17,
        [EnumClassName("DrawerLoan")]
        DrawerLoan = 18,
        [EnumClassName("BankDeposit")]
        BankDeposit = 19,
        [EnumClassName("Coupon")]
        Coupon = 20,
        [EnumClassName("ServiceCharge")]
        ServiceCharge = 21,
        [EnumClassName("DebitFee")]
        DebitFee = 22,
        [EnumClassName("CashBack")]
        CashBack = 23,
        [EnumClassName("ItemDiscount")]
        ItemDiscount = 24,
        [EnumClassName("ItemCoupon")]
        ItemCoupon = 25,
        [EnumClassName("OrderDiscount")]
        OrderDiscount = 26,
        [EnumClassName("OrderCoupon")]
        OrderCoupon = 27,
        [EnumClassName("EFTDetail")]
        EFTDetail = 28,
        [EnumClassName("DeclaredTips")]
        DeclaredTips = 29,
        [EnumClassName("CancelOrder")]
        CancelOrder = 30,
        [EnumClassName("TaxExempt")]
        TaxExempt = 31,
        [EnumClassName("Counts")]
        Counts = 32,
        [EnumClassName("DeletionAfterTender")]
        DeletionAfterTender = 33,
        [EnumClassName("RetrieveandRefund")]
        RetrieveandRefund = 34,
        [EnumClassName("Checksum")]
        Checksum = 35,
        [EnumClassName("ChecksumDebitTotal")]
        ChecksumDebitTotal = 36,
        [EnumClassName("ChecksumTranCount")]
        ChecksumTranCount = 37,
        [EnumClassName("ChecksumSummary")]
        ChecksumSummary = 38,
        [EnumClassName("GiftCardSold")]
        GiftCardSold = 39,
        [EnumClassName("UnfinalizedOrder")]
        UnfinalizedOrder = 40,
        [EnumClassName("Batch")]
        Batch = 41,
        [EnumClassName("DriveOff")]
        DriveOff = 42,
        [EnumClassName("PriceOverride")]
        PriceOverride = 43,
        [EnumClassName("SafeDrop")]
        SafeDrop = 44,
        [EnumClassName("SafeLoan")]
        SafeLoan = 45,
        [EnumClassName("CountDrawer")]
        CountDrawer = 46,
        [EnumClassName("GiftCardReload")]
        GiftCardReload = 47,
        [EnumClassName("GiftCardActivate")]
        GiftCardActivate = 48,
        [EnumClassName("OfflineCreditDecline")]
        OfflineCreditDecline = 49,
        [EnumClassName("AccountPaidIn")]
        AccountPaidIn = 50,
        [EnumClassName("EndofShiftCounts")]
        EndofShiftCounts = 51,
        [EnumClassName("ServiceType")]
        ServiceType = 52,
        [EnumClassName("TipsSummary")]
        TipsSummary = 53
    }
    /// <summary>
    /// Numbering starts at 1, so the default value 0 of this enum matches no named member.
    /// </summary>
    public enum FuelEventRecordSubType : short
    {
        [EnumClassName("TankDip")]
        TankDip = 1,
        [EnumClassName("PumpTest")]
        PumpTest = 2,
        [EnumClassName("Delivery")]
        Delivery = 3,
        [EnumClassName("MeterReading")]
        MeterReading = 4,
        [EnumClassName("PriceChange")]
        PriceChange = 5,
        [EnumClassName("ManualMeterReading")]
        ManualMeterReading = 6
    }
}
