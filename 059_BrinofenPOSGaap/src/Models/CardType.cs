/*
 * Card kinds with fixed values 0 to 9. Each member carries an EnumClassName attribute that repeats
 * its own name as text, and Card (0) is the default.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Gaap.Models
{
	public enum CardType
	{
		[EnumClassName("Card")]
		Card = 0,
		[EnumClassName("Master")]
		Master = 1,
		[EnumClassName("Visa")]
		Visa = 2,
		[EnumClassName("Amex")]
		Amex = 3,
		[EnumClassName("Diners")]
		Diners = 4,
		[EnumClassName("Other")]
		Other = 5,
		[EnumClassName("VisaElectron")]
		VisaElectron = 6,
		[EnumClassName("Maestro")]
		Maestro = 7,
		[EnumClassName("InterfaceUnknown")]
		InterfaceUnknown = 8,
		[EnumClassName("ManualEntry")]
		ManualEntry = 9,
	}
}
