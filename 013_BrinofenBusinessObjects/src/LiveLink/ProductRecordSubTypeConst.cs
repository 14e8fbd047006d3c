namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// All Produce record subtype constant
	/// </summary>
	public class ProductRecordSubTypeConst
	{

		/// <summary>
		/// Production event.
		/// </summary>
		public const string Production = "Production";

		/// <summary>
		/// Waste.
		/// </summary>
		public const string Waste = "Waste";

		/// <summary>
		/// Stock.
		/// </summary>
		public const string Stock = "Stock";

		/// <summary>
		/// Sampling. 
		/// </summary>
		public const string Sampling = "Sampling";

	}
}
