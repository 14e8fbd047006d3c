namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// All values that can be stored in Header_Record_Type_UC, when Record_Type is the H record.
	/// </summary>
	public class HeaderRecordSubTypeConst
	{
		/// <summary>
		/// Header Sub Type Record is a sale.
		/// </summary>
		public const string Sales = "Sales";

		/// <summary>
		/// Header Sub Type Record is a FinancialEvent.
		/// </summary>
		public const string FinancialEvent = "FinancialEvent";

		/// <summary>
		/// Header Sub Type Record is a OtherEvent.
		/// </summary>
		public const string OtherEvent = "OtherEvent";
		
		/// <summary>
		/// Header Sub Type Record is a FuelEvent.
		/// </summary>
		public const string FuelEvent = "FuelEvent";

		/// <summary>
		/// Header Sub Type Record is a ProductEvent.
		/// </summary>
		public const string ProductEvent = "ProductEvent";
		
		/// <summary>
		/// Header Sub Type Record is an OperatorEvent.
		/// </summary>
		public const string OperatorEvent = "OperatorEvent";
		
		/// <summary>
		/// Header Sub Type Record is an DayEvent.
		/// </summary>
		public const string DayEvent = "DayEvent";
		
		/// <summary>
		/// Header Sub Type Record is a SOS.
		/// </summary>
		public const string SOS = "SOS";

		/// <summary>
		/// Header Sub Type Record is a reversal header.
		/// </summary>
		public const string ReverseSales = "ReverseSales";

		/// <summary>
		/// A record indicating a waste.
		/// </summary>
		public const string Waste = "Waste";

	}
}
