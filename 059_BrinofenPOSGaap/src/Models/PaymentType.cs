/*
 * Tender kinds numbered 1 to 8, each tagged by EnumClassName. They match the eight named tender
 * totals on GaapSalesHeader.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Gaap.Models
{
	public enum PaymentType
	{
		[EnumClassName("Cash")]
		Cash = 1,
		[EnumClassName("Card")]
		Card = 2,
		[EnumClassName("Cheque")]
		Cheque = 3,
		[EnumClassName("TravellersCheque")]
		TravellersCheque = 4,
		[EnumClassName("Account")]
		Account = 5,
		[EnumClassName("DebitCard")]
		DebitCard = 6,
		[EnumClassName("StaffMeal")]
		StaffMeal = 7,
		[EnumClassName("Voucher")]
		Voucher = 8,
	}
}
