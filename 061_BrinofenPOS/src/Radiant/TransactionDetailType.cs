/*
 * Names each kind of detail line a transaction can hold with a fixed short code, and tags every
 * member with an EnumClassName attribute whose text is what anything reading that attribute sees.
 * The codes are single identifiers rather than bit flags, are sparse, and are not kept in numeric
 * order. A new member's code therefore has to be checked against the whole list, not just its
 * neighbours, because two members with one code become aliases of each other.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Backed by short, so every code must stay within -32768..32767; the largest here, 10916,
    /// leaves room, but a code above 32767 would not compile.
    /// </summary>
    internal enum TransactionDetailType : short
    {
        /// <summary>
        /// Casting a short that matches no member yields an unnamed enum value, not Undefined, so
        /// Undefined only appears where code assigns it.
        /// </summary>
        [EnumClassName("Undefined")]
        Undefined = -1,

        [EnumClassName("TransactionDiscount")]
        TransactionDiscount = 10104,
        [EnumClassName("Combo")]
        Combo = 10106,
        [EnumClassName("Condiment")]
        Condiment = 10107,
        [EnumClassName("ItemDiscount")]
        ItemDiscount = 10108,
        [EnumClassName("Item")]
        Item = 10109,
        [EnumClassName("Tax")]
        Tax = 10117,
        [EnumClassName("Tender")]
        Tender = 10118,
        [EnumClassName("TaxExempt")]
        TaxExempt = 10120,
        [EnumClassName("FlavorItem")]
        FlavorItem = 10123,
        [EnumClassName("TextItem")]
        TextItem = 10124,
        [EnumClassName("ItemCoupon")]
        ItemCoupon = 10125,
        [EnumClassName("TransactionCoupon")]
        TransactionCoupon = 10126,
        [EnumClassName("DebitFee")]
        DebitFee = 10133,
        [EnumClassName("CashBack")]
        CashBack = 10134,
        [EnumClassName("ContainerDeposit")]
        ContainerDeposit = 10140,
        [EnumClassName("Tip")]
        Tip = 10166,
        [EnumClassName("ServiceCharge")]
        ServiceCharge = 10167,
        [EnumClassName("ItemLoyaltyDiscount")]
        ItemLoyaltyDiscount = 10277,
        [EnumClassName("CashChange")]
        CashChange = 10309,
        [EnumClassName("PickupDiscount")]
        PickupDiscount = 10345,
        /// <summary>
        /// From here on several attribute texts contain spaces and differ from the member name
        /// (SeatItem carries "Seat Item"), which matters to anything matching on that text.
        /// </summary>
        [EnumClassName("Seat Item")]
        SeatItem = 10350,
        [EnumClassName("Vehicle Description")]
        VehicleDescription = 10360,
        [EnumClassName("Seat Total")]
        SeatTotal = 10367,
        [EnumClassName("Donation Item")]
        DonationItem = 10601,
        [EnumClassName("Deferred Credit Tender")]
        DeferredCreditTender = 10611,
        [EnumClassName("External Credit Tender")]
        ExternalCreditTender = 10660,
        [EnumClassName("Address")]
        Address = 10725,
        [EnumClassName("Customer Confirmation")]
        CustomerConfirmation = 10729,
        [EnumClassName("Reason Code Text")]
        ReasonCodeText = 10742,
        /// <summary>
        /// The attribute text spells InFORM while the member names use Inform.
        /// </summary>
        [EnumClassName("InFORM Account")]
        InformAccount = 10752,
        [EnumClassName("InFORM Account Invoice")]
        InformAccountInvoice = 10753,
        [EnumClassName("InFORM Account Description")]
        InformAccountDescription = 10754,
        [EnumClassName("Restaurant Notes")]
        RestaurantNotes = 10757,
        [EnumClassName("TaxFee")]
        TaxFee = 10828,
        // Tax and tender lines of a TranToEI detail group (EventId), and the drawer events its tender
        // lines are booked under. A drawer event is told by its transaction's TransactionType, so a
        // loan into the drawer and a pick-up out of it carry the Loan and PickUp codes.
        [EnumClassName("Loan Drawer In")]
        LoanDrawerInEvent = 10200,
        [EnumClassName("Pickup Drawer Out")]
        PickupDrawerOutEvent = 10197,
        [EnumClassName("Transaction Sales Tax")]
        TransactionSalesTax = 10901,
        [EnumClassName("Transaction UTL Tax")]
        TransactionUTLTax = 10902,
        [EnumClassName("Transaction Calculated Sales Tax")]
        TransactionCalculatedSalesTax = 10903,
        [EnumClassName("Transaction Cash Tender")]
        TransactionCashTender = 10904,
        [EnumClassName("Transaction Check Tender")]
        TransactionCheckTender = 10905,
        [EnumClassName("Transaction Debit Tender")]
        TransactionDebitTender = 10906,
        [EnumClassName("Transaction Credit Tender")]
        TransactionCreditTender = 10907,
        [EnumClassName("Transaction Charge Tender")]
        TransactionChargeTender = 10908,
        [EnumClassName("Transaction Gift Card Tender")]
        TransactionGiftCardTender = 10909,
        /// <summary>
        /// The loan and pickup In/Out pairs are split across ranges (LoanDrawerInEvent 10200 versus
        /// LoanDrawerOutEvent 10910), while the transfer pair below has adjacent codes 10914 and
        /// 10915.
        /// </summary>
        [EnumClassName("Loan Drawer Out")]
        LoanDrawerOutEvent = 10910,
        [EnumClassName("Pickup Drawer In")]
        PickupDrawerInEvent = 10911,
        [EnumClassName("Pickup Drawer Over Drop")]
        PickupDrawerOverDropEvent = 10912,
        [EnumClassName("Pickup Drawer Short Drop")]
        PickupDrawerShortDropEvent = 10913,
        [EnumClassName("Transfer Drawer Out")]
        TransferDrawerOutEvent = 10914,
        [EnumClassName("Transfer Drawer In")]
        TransferDrawerInEvent = 10915,
        [EnumClassName("Transfer Drawer Over Drop")]
        TransferDrawerOverDropEvent = 10916
    }
}
