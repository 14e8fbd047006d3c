namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// All values that can be stored in SOS_Record_Sub_Type_UC, when Record_Type is the S record.
	/// </summary>
	public class SosRecordSubTypeConst
	{
		/// <summary>
		/// SOS Subtype: OrderStart
		/// </summary>
		public const string OrderStart = "OrderStart";

		/// <summary>
		/// SOS Subtype: FirstItem
		/// </summary>
		public const string FirstItem = "FirstItem";

		/// <summary>
		/// SOS Subtype: OrderTotal
		/// </summary>
		public const string OrderTotal = "OrderTotal";

		/// <summary>
		/// SOS Subtype: OrderTender
		/// </summary>
		public const string OrderTender = "Tendered";

		/// <summary>
		/// SOS Subtype: KitOrderBump
		/// </summary>
		public const string KitOrderBump = "BumpTime";

		/// <summary>
		/// SOS Subtype: DriverDispatched
		/// </summary>
		public const string DriverDispatched = "DriverDispatched";

		/// <summary>
		/// SOS Subtype: DriverReturned
		/// </summary>
		public const string DriverReturned = "DriverReturned";

		/// <summary>
		/// SOS Subtype: OrderStore
		/// </summary>
		public const string OrderStore = "OrderStore";

		/// <summary>
		/// SOS Subtype: OrderRecall
		/// </summary>
		public const string OrderRecall = "OrderRecall";

		/// <summary>
		/// SOS Subtype: DrawerClose
		/// </summary>
		public const string DrawerClose = "DrawerClose";

		/// <summary>
		/// SOS Subtype: KitOrderArrive
		/// </summary>
		public const string KitOrderArrive = "KitchenArrive";

		/// <summary>
		/// SOS Subtype: OrderCancel
		/// </summary>
		public const string OrderCancel = "OrderCancel";

		/// <summary>
		/// SOS Subtype: OrderDeliver
		/// </summary>
		public const string OrderDeliver = "OrderDeliver";

		/// <summary>
		/// SOS Subtype: OrderPrepared
		/// </summary>
		public const string OrderPrepared = "OrderPrepared";

		/// <summary>
		/// SOS Subtype: OrderServe
		/// </summary>
		public const string OrderServe = "OrderServe";

		/// <summary>
		/// SOS Subtype: OrderEnd
		/// </summary>
		public const string OrderEnd = "OrderEnd";

	}
}
