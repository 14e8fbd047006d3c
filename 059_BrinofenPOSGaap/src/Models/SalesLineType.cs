/*
 * Line kinds stored as short; an unset value reads as Unknown (0).
 */
namespace Brinofen.POS.Gaap.Models
{
	public enum SalesLineType : short
	{
		Unknown = 0,
		Item = 1,
		ItemVoid = 2,
		Refund = 3,
	}
}
