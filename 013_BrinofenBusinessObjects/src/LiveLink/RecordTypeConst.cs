namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// All Possible values in the Record_Type column of the livetran table.
	/// </summary>
	public class RecordTypeConst
	{
		/// <summary>
		/// Record Type: Head.
		/// </summary>
		public const string Header = "H";

		/// <summary>
		/// Record Type: Item.
		/// </summary>
		public const string Item = "I";

		/// <summary>
		/// Record Type: Item Modifier.
		/// </summary>
		public const string ItemModifier = "IM";

		/// <summary>
		/// Record Type: Financial.
		/// </summary>
		public const string Financial = "F";

		/// <summary>
		/// Record Type: Control.
		/// </summary>
		public const string Control = "C";

		/// <summary>
		/// Record Type: SOS.
		/// </summary>
		public const string SpeedOfService = "S";

		/// <summary>
		/// Record Type: Member.
		/// </summary>
		public const string LoyaltyMember = "M";

		/// <summary>
		/// Record Type: Time And Attendance.
		/// </summary>
		public const string TimeAndAttendance = "T";

		/// <summary>
		/// Record Type: Product.
		/// </summary>
		public const string Product = "P";

		/// <summary>
		/// Record Type: Inventory.
		/// </summary>
		public const string Inventory = "V";

		/// <summary>
		/// Record Type: Store information.
		/// </summary>
		public const string Storeinformation = "SI";

		/// <summary>
		/// Record Type: CompressedXml.
		/// </summary>
		public const string CompressedXml = "TLD";        

		/// <summary>
		/// Record Type: Fuel.
		/// </summary>
		public const string Fuel = "FUEL";

		/// <summary>
		/// Record Type: Alert.
		/// </summary>
		public const string Alert = "ALERT";

	    /// <summary>
	    /// Record Type: Validation.
	    /// </summary>
	    public const string Validation = "VALIDATION";

        /// <summary>
        /// Record Type: Item Void
        /// </summary>
        public const string ItemVoid = "IV";

        /// <summary>
        /// Record Type: Delivery Grid; storeInfo 
        /// </summary>
        public const string DeliveryGrid = "DELIVERYGRID";
	}
}
