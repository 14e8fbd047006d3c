/*
 * Item categories; PreparationItem (4) marks modifier lines in GaapSalesLine.IsModifier.
 */
namespace Brinofen.POS.Gaap.Models
{
	public enum ItemStatus
	{
		Normal = 0,
		Production = 2,
		PreparationItem = 4,
		ServiceItem = 6,
		DeliveryChargeItem = 7,
		DiscountVoucherItem = 8,
	}
}
