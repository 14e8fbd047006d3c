/*
 * Header kinds 1, 7 and 8; GaapSalesHeader.IsVoid tests Void.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Gaap.Models
{
	public enum SalesHeaderTypes
	{
		[EnumClassName("Normal")]
		Normal = 1,
		[EnumClassName("Stored")]
		Stored = 7,
		[EnumClassName("Void")]
		Void = 8
	}
}
