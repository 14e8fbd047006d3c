/*
 * Lists transaction mode options as single-bit long values, so one mode field can hold several at
 * once by OR-ing them; bits 0–3, 5, 10, 17, 20, 21, 23 and 30 carry no member.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Backed by long because ExternalPos is 2^31 = 2147483648, one past int.MaxValue.
    /// </summary>
    internal enum TransactionMode : long
    {
        /// <summary>
        /// With no [Flags] attribute, a combined value such as WebOrderHasExternalTender |
        /// DeferredOrder = 16 + 128 = 144 prints as the number 144; test a single option with (mode
        /// &amp; option) != 0.
        /// </summary>
        [EnumClassName("Web Order has External Tender")]
        WebOrderHasExternalTender = 16,
        [EnumClassName("Auto Finalize External Tender")]
        AutoFinalizeExternalTender = 64,
        [EnumClassName ("DeferredOrder" )]
        DeferredOrder = 128,
        [EnumClassName ("Loyalty Member Assigned" )]
        LoyaltyMemberAssigned = 256,
        [EnumClassName ("Loyalty Offline Discount" )]
        LoyaltyOfflineDiscount = 512,
        [EnumClassName ("Order Confirmed" )]
        OrderConfirmed = 2048,
        [EnumClassName ("Tran Discount or Coupon" )]
        TranDiscountOrCoupon = 4096,
        [EnumClassName ("Created for Security" )]
        CreatedforSecurity = 8192,
        [EnumClassName ("Always Print Survey" )]
        AlwaysPrintSurvey = 16384,
        [EnumClassName ("Frequency Check Used" )]
        FrequencyCheckUsed = 32768,
        [EnumClassName ("Deferred Credit Tender" )]
        DeferredCreditTender = 65536,
        [EnumClassName ("Transaction Has Tent Number" )]
        TransactionHasTentNumber = 262144,
        [EnumClassName ("Combined Transactions" )]
        CombinedTransactions = 524288,
        [EnumClassName ("Web Order" )]
        WebOrder = 4194304,
        [EnumClassName ("Store And Fire" )]
        StoreAndFire = 16777216,
        [EnumClassName ("Tax Exempt" )]
        TaxExempt = 33554432,
        [EnumClassName ("Training" )]
        Training = 67108864,
        [EnumClassName ("High Volume" )]
        HighVolume = 134217728,
        [EnumClassName ("Web Deferred Credit Tender" )]
        WebDeferredCreditTender = 268435456,
        [EnumClassName ("Manually Set Release Time" )]
        ManuallySetReleaseTime = 536870912,
        [EnumClassName ("External POS" )]
        ExternalPos = 2147483648
    }
}
