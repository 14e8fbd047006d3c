namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// All values that can be stored in Control_Record_Sub_Type_UC, when Record_Type is the C record.
	/// </summary>
	public class ControlRecordSubTypeConst
	{
		/// <summary>
		/// Control Subtype: CashierOpen 
		/// </summary>
		public const string CashierOpen = "CashierOpen";

		/// <summary>
		/// Control Subtype: CashierClose 
		/// </summary>
		public const string CashierClose = "CashierClose";

		/// <summary>
		/// Control Subtype: RegisterClose
		/// </summary>
		public const string RegisterClose = "RegisterClose";

		/// <summary>
		/// Control Subtype: DayOpen
		/// </summary>
		public const string DayOpen = "DayOpen";

		/// <summary>
		/// Control Subtype: DayClose
		/// </summary>
		public const string DayClose = "DayClose";

		/// <summary>
		/// Control Subtype: NoSale
		/// </summary>
		public const string NoSale = "NoSale";

		/// <summary>
		/// Control Subtype: ServerOpen
		/// </summary>
		public const string ServerOpen = "ServerOpen";

		/// <summary>
		/// Control Subtype: ServerClose
		/// </summary>
		public const string ServerClose = "ServerClose";

		/// <summary>
		/// Control Subtype: CashierSignedOn
		/// </summary>
		public const string CashierSignedOn = "CashierSignedOn";

		/// <summary>
		/// Control Subtype: CashierSignedOff
		/// </summary>
		public const string CashierSignedOff = "CashierSignedOff";

		/// <summary>
		/// Control Subtype: ServerSignedOn
		/// </summary>
		public const string ServerSignedOn = "ServerSignedOn";

		/// <summary>
		/// Control Subtype: ServerSignedOff
		/// </summary>
		public const string ServerSignedOff = "ServerSignedOff";

		/// <summary>
		/// Control Subtype: ShiftClose
		/// </summary>
		public const string ShiftClose = "ShiftClose";

		/// <summary>
		/// Control Subtype: BatchTran
		/// </summary>
		public const string BatchTran = "BatchTran";

		/// <summary>
		/// Control Subtype: SecurityOverride
		/// </summary>
		public const string SecurityOverride = "SecurityOverride";

		/// <summary>
		/// Control Subtype: OperatorShift
		/// </summary>
		public const string OperatorShift = "OperatorShift";

		/// <summary>
		/// Control Subtype: ShiftOpen
		/// </summary>
		public const string ShiftOpen = "ShiftOpen";

		/// <summary>
		/// Control Subtype: RegisterOpen
		/// </summary>
		public const string RegisterOpen = "RegisterOpen";

		/// <summary>
		/// Control Subtype: FinalPickup
		/// </summary>
		public const string FinalPickup = "FinalPickup";

		/// <summary>
		/// Control Subtype: ShiftValidate
		/// </summary>
		public const string ShiftValidate = "ShiftValidate";

		/// <summary>
		/// Control Subtype: OnAccountCustomer
		/// </summary>
		public const string OnAccountCustomer = "OnAccountCustomer";

        /// <summary>
        /// Control Subtype: CodeRegister
        /// </summary>
        public const string CodeRegister = "CodeRegister";

		/// <summary>
		/// Control Subtype: NonProduct
		/// </summary>
		public const string NonProduct = "NonProduct";

		/// <summary>
		/// Control Subtype: OpeningForeverRead
		/// </summary>
		public const string OpeningForeverRead = "OpeningForeverRead";

	    /// <summary>
	    /// Control Subtype: NonProductTax
	    /// </summary>
	    public const string NonProductTax = "NonProductTax";

	    /// <summary>
	    /// Control Subtype: RegisterDetached
	    /// </summary>
	    public const string RegisterDetached = "RegisterDetached";
        
	    /// <summary>
	    /// Control Subtype: ForeignCurrency
	    /// </summary>
	    public const string ForeignCurrency = "ForeignCurrency";
        
		/// <summary>
        /// Control Subtype: OtherReceipt
        /// </summary>
        public const string OtherReceipts = "OtherReceipts";
       
		/// <summary>
        /// Control Subtype: StartingFloat
        /// </summary>
		public const string StartingFloat = "Starting Float";

		/// <summary>
        /// Control Subtype: ClosingFloat
        /// </summary>
		public const string ClosingFloat = "Closing Float";

		/// <summary>
        /// Control Subtype: OtherPayments
        /// </summary>
        public const string OtherPayments = "OtherPayments";
    }
}
