namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// <para>
	/// All values that can be stored in Item_Record_Type_UC, when Record_Type is the I record.
	/// </para>
	/// <para>
	/// To determine how to interpret an Item record here is the hierarchy to use:<br></br>
	/// <br></br>
	/// 1 If the Product_ID report field is present then look at this value.<br></br>
	/// 2 If the Item_Record_Sub_Type is present then look at this value.<br></br>
	/// 3 Look at whether or not the Product class ProdSpec.PluMgt.MarkAsPluExport is true or not.<br></br>
	/// - If it is false, regular item.<br></br>
	/// - If it is true, look at value in the Item_Identification_Code field.  Items of the form DA(A/B/E/F/I/P/U/X);Y;Z are item modifiers.  Where ';'s are actual semi-colons and '(A/B/E/F/I/P/U/X)' means one of those modifier codes.
	/// </para>
	/// </summary>
	public class ItemRecordSubTypeConst
	{
		/// <summary>
		/// Item Subtype: Combo
		/// </summary>
		public const string Combo = "Combo";

		/// <summary>
		/// Item Subtype: NormalItem.
		/// </summary>
		public const string Item = "Item";

		/// <summary>
		/// Item Subtype: Condiment.
		/// </summary>
		public const string Condiment = "Condiment";

		/// <summary>
		/// Item Subtype: Modifier.
		/// </summary>
		public const string Modifier = "Modifier";

		/// <summary>
		/// Item SubType: ContainerDeposit
		/// </summary>
		public const string ContainerDeposit = "ContainerDeposit";

		/// <summary>
		/// Item SubType: NonSalesItem
		/// </summary>
		public const string NonSalesItem = "NonSalesItem";

		/// <summary>
		/// Item SubType: MoneyOrder
		/// </summary>
		public const string MoneyOrder = "MoneyOrder";

		/// <summary>
		/// Item SubType: Fuel
		/// </summary>
		public const string Fuel = "Fuel";

		/// <summary>
		/// Item SubType: Component
		/// </summary>
		public const string Component = "Component";
	}
}
