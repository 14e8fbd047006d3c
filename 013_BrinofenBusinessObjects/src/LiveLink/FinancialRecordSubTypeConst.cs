namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// All values that can be stored in Finanical_Record_Sub_Type_UC, when Record_Type is the F record.
	/// </summary>
	public class FinancialRecordSubTypeConst
	{
		/// <summary>
		/// Finacial Subtype: Discount
		/// </summary>
		public const string Discount = "Discount";

		/// <summary>
		/// Finacial Subtype: Free
		/// </summary>
		public const string Free = "Free";

		/// <summary>
		/// Finacial Subtype: Compliment.
		/// </summary>
		public const string Compliments = "Compliments";

		/// <summary>
		/// Finacial Subtype: Promo.
		/// </summary>
		public const string Promo = "Promo";

		/// <summary>
		/// Finacial Subtype: Payment.
		/// </summary>
		public const string Payment = "Payment";

		/// <summary>
		/// Finacial Subtype: Rounding.
		/// </summary>
		public const string Rounding = "Rounding";

		/// <summary>
		/// Finacial Subtype: Tax.
		/// </summary>
		public const string Tax = "Tax";

		/// <summary>
		/// Finacial Subtype: Refunds.
		/// </summary>
		public const string Refunds = "Refunds";

		/// <summary>
		/// Finacial Subtype: ItemVoid.
		/// </summary>
		public const string ItemVoid = "ItemVoid";

		/// <summary>
		/// Finacial Subtype: Tips.
		/// </summary>
		public const string Tips = "Tips";

		/// <summary>
		/// Finacial Subtype: Training.
		/// </summary>
		public const string Training = "Training";

		/// <summary>
		/// Finacial Subtype: Waste.
		/// </summary>
		public const string Waste = "Waste";

		/// <summary>
		/// Finacial Subtype: Deleation Before.
		/// </summary>
		public const string DeletionBefore = "DeletionBefore";

		/// <summary>
		/// Finacial Subtype: Deleation After.
		/// </summary>
		public const string DeletionAfter = "DeletionAfter";

		/// <summary>
		/// Finacial Subtype: Covers.
		/// </summary>
		public const string Covers = "Covers";

		/// <summary>
		/// Finacial Subtype: DrawerSkim.
		/// </summary>
		public const string DrawerSkim = "DrawerSkim";

		/// <summary>
		/// Finacial Subtype: PaidOut.
		/// </summary>
		public const string PaidOut = "PaidOut";

		/// <summary>
		/// Finacial Subtype: PaidIn.
		/// </summary>
		public const string PaidIn = "PaidIn";

		/// <summary>
		/// Finacial Subtype: DrawerLoan.
		/// </summary>
		public const string DrawerLoan = "DrawerLoan";

		/// <summary>
		/// Finacial Subtype: BankDeposit.
		/// </summary>
		public const string BankDeposit = "BankDeposit";

		/// <summary>
		/// Finacial Subtype: Coupon.
		/// </summary>
		public const string Coupon = "Coupon";

		/// <summary>
		/// Finacial Subtype: ServiceCharge.
		/// </summary>
		public const string ServiceCharge = "ServiceCharge";

		/// <summary>
		/// Finacial Subtype: DebitFee.
		/// </summary>
		public const string DebitFee = "DebitFee";

		/// <summary>
		/// Finacial Subtype: CashBack.
		/// </summary>
		public const string CashBack = "CashBack";

		/// <summary>
		/// Finacial Subtype: ItemDiscount.
		/// </summary>
		public const string ItemDiscount = "ItemDiscount";

		/// <summary>
		/// Finacial Subtype: ItemCoupon.
		/// </summary>
		public const string ItemCoupon = "ItemCoupon";

		/// <summary>
		/// Finacial Subtype: OrderDiscount.
		/// </summary>
		public const string OrderDiscount = "OrderDiscount";

		/// <summary>
		/// Finacial Subtype: OrderCoupon.
		/// </summary>
		public const string OrderCoupon = "OrderCoupon";

		/// <summary>
		/// Finacial Subtype: EFTDetail.
		/// </summary>
		public const string EFTDetail = "EFTDetail";

		/// <summary>
		/// Finacial Subtype: DeclaredTips.
		/// </summary>
		public const string DeclaredTips = "DeclaredTips";

		/// <summary>
		/// Finacial Subtype: CancelOrder.
		/// </summary>
		public const string CancelOrder = "CancelOrder";

		/// <summary>
		/// Finacial Subtype: TaxExempt.
		/// </summary>
		public const string TaxExempt = "TaxExempt";

		/// <summary>
		/// Finacial Subtype: Count.
		/// </summary>
		public const string Counts = "Counts";

		/// <summary>
		/// Finacial Subtype: Deletion After Tender.
		/// </summary>
		public const string DeletionAfterTender = "DeletionAfterTender";

		/// <summary>
		/// Finacial Subtype: Retrieve And Refund.
		/// </summary>
		public const string RetrieveandRefund = "RetrieveandRefund";

		/// <summary>
		/// Finacial Subtype: Checksum.
		/// </summary>
		public const string Checksum = "Checksum";

		/// <summary>
		/// Finacial Subtype: ChecksumDebitTotal.
		/// </summary>
		public const string ChecksumDebitTotal = "ChecksumDebitTotal";

		/// <summary>
		/// Finacial Subtype: ChecksumTranCount.
		/// </summary>
		public const string ChecksumTranCount = "ChecksumTranCount";

		/// <summary>
		/// Finacial Subtype: ChecksumSummary.
		/// </summary>
		public const string ChecksumSummary = "ChecksumSummary";

		/// <summary>
		/// Finacial Subtype: GiftCardSold.
		/// </summary>
		public const string GiftCardSold = "GiftCardSold";

		/// <summary>
		/// Finacial Subtype: UnfinalizedOrder.
		/// </summary>
		public const string UnfinalizedOrder = "UnfinalizedOrder";

		/// <summary>
		/// Finacial Subtype: Batch.
		/// </summary>
		public const string Batch = "Batch";

		/// <summary>
		/// Finacial Subtype: DriveOff.
		/// </summary>
		public const string DriveOff = "DriveOff";

		/// <summary>
		/// Finacial Subtype: PriceOverride.
		/// </summary>
		public const string PriceOverride = "PriceOverride";

		/// <summary>
		/// Finacial Subtype: SafeDrop.
		/// </summary>
		public const string SafeDrop = "SafeDrop";

		/// <summary>
		/// Finacial Subtype: SafeLoan.
		/// </summary>
		public const string SafeLoan = "SafeLoan";

		/// <summary>
		/// Finacial Subtype: CountDrawer
		/// </summary>
		public const string CountDrawer = "CountDrawer";

		/// <summary>
		/// Financial Subtype: GiftCardReload.
		/// </summary>
		public const string GiftCardReload = "GiftCardReload";

		/// <summary>
		/// Financial Subtype: GiftCardActivate.
		/// </summary>
		public const string GiftCardActivate = "GiftCardActivate";

		/// <summary>
		/// Financial Subtype : Offline Credit Transaction Declined
		/// </summary>
		public const string OfflineCreditDecline = "OfflineCreditDecline";

		/// <summary>
		/// Financial Subtype : Account Payment
		/// </summary>
		public const string AccountPaidIn = "AccountPaidIn";

        /// <summary>
        /// Financial Subtype : EndofShiftCounts
        /// </summary>
        public const string EndofShiftCounts = "EndofShiftCounts";

	    /// <summary>
	    /// Finacial Subtype: ServiceType
	    /// </summary>
	    public const string ServiceType = "ServiceType";

        /// <summary>
        /// Finacial Subtype: TipsSummary
        /// </summary>
        public const string TipsSummary = "TipsSummary";

	    /// <summary>
	    /// Financial Subtype: Reduction (blank out a field)
	    /// </summary>
	    public const string Reduction = "Reduction";
       
        /// <summary>
        /// Finical Subtype: Cashier Product Sales
        /// </summary>
        public const string CashierProductSales = "CashierProductSales";

        /// <summary>
        /// Finical Subtype: Cashier Non Product Sales
        /// </summary>
        public const string CashierNonProductSales = "CashierNonProductSales";

        /// <summary>
        /// Finical Subtype: Cashier Gift Coupon Sales
        /// </summary>
        public const string CashierGiftCouponSales = "CashierGiftCouponSales";

        /// <summary>
        /// Finical Subtype: Cashier Sales Tax
        /// </summary>
        public const string CashierSalesTax = "CashierSalesTax";

	    /// <summary>
	    /// Financial Subtype: Surcharge
	    /// </summary>
	    public const string Surcharge = "Surcharge";

        /// <summary>
        /// Financial Subtype: Close variance
        /// </summary>
        public const string CashierCloseVariance = "CashierCloseVariance";
    }
}
