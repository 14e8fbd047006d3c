/*
 * Gives each kind of transaction a fixed short code with an EnumClassName text. The codes are
 * plain identifiers, not bits, so a value names one kind by equality, and masking them would mix
 * unrelated codes. Undefined (-1) stands outside the 10157–10732 range the other codes occupy.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    internal enum TransactionType : short
    {
        [EnumClassName("Undefined")]
        Undefined = -1,

        [EnumClassName("EodTransaction")]
        EodTransaction = 10157,
        [EnumClassName("BatchTran")]
        BatchTran = 10186,
        [EnumClassName("PaidIn")]
        PaidIn = 10187,
        [EnumClassName("OperatorStatus")]
        OperatorStatus = 10188,
        [EnumClassName("RegularSales")]
        RegularSales = 10190,
        [EnumClassName("NoSales")]
        NoSales = 10191,
        [EnumClassName("Refund")]
        Refund = 10192,
        [EnumClassName("RetrieveandRefund")]
        RetrieveandRefund = 10193,
        [EnumClassName("PaidOut")]
        PaidOut = 10194,
        [EnumClassName("ClockIn")]
        ClockIn = 10195,
        [EnumClassName("ClockOut")]
        ClockOut = 10196,
        /// <summary>
        /// PickUp and Loan share their codes with TransactionDetailType's drawer events, so
        /// (TransactionDetailType)(short)TransactionType.Loan gives LoanDrawerInEvent (10200) and
        /// PickUp gives PickupDrawerOutEvent (10197).
        /// </summary>
        [EnumClassName("PickUp")]
        PickUp = 10197,
        [EnumClassName("Loan")]
        Loan = 10200,
        [EnumClassName("EndofShiftCounts")]
        EndofShiftCounts = 10225,
        [EnumClassName("StartingDrawerCounts")]
        StartingDrawerCounts = 10226,
        [EnumClassName("MealStart")]
        MealStart = 10227,
        [EnumClassName("MealEnd")]
        MealEnd = 10228,
        [EnumClassName("BreakStart")]
        BreakStart = 10231,
        [EnumClassName("BreakEnd")]
        BreakEnd = 10232,
        [EnumClassName("ChangeSafeStartingCount")]
        ChangeSafeStartingCount = 10283,
        [EnumClassName("ChangeSafeEndingCount")]
        ChangeSafeEndingCount = 10284,
        [EnumClassName("AccountPaidIn")]
        AccountPaidIn = 10297,
        [EnumClassName("DeclaredTips")]
        DeclaredTips = 10302,
        [EnumClassName("FinalPickup")]
        FinalPickup = 10337,
        [EnumClassName("SafeDeposit")]
        SafeDeposit = 10341,
        [EnumClassName("WasteSampling")]
        WasteSampling = 10370,
        [EnumClassName("RefundWasteSampling")]
        RefundWasteSampling = 10371,
        /// <summary>
        /// The last two attribute texts contain spaces, and CollectedSalesRefund carries "Collected
        /// Sale Refund", so name and text cannot stand in for each other in lookups.
        /// </summary>
        [EnumClassName("Paid In Refund")]
        PaidInRefund = 10731,
        [EnumClassName("Collected Sale Refund")]
        CollectedSalesRefund = 10732
    }
}
