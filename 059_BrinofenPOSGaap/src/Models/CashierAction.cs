/*
 * Cashier events; the number becomes GaapCashierLine.TransactionId's leading digit.
 */
namespace Brinofen.POS.Gaap.Models
{
	public enum CashierAction
	{
		CashierOpen = 1,
		CashierClose = 2,
		DrawerSkim = 3,
		EndOfDay = 4,
	}
}
