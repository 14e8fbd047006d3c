/*
 * Declares reads of a DetailList by a long chk_seq, and of menu-item, tender, discount and
 * surcharge lists by an int chk_seq.
 */
using System.Collections.Generic;
using Brinofen.POS.Obrerix.BusinessObjects;

namespace Brinofen.POS.Obrerix.Data.Interface
{
	public interface IDetailRepository
	{
		DetailList GetCheckDetails(long chk_seq);
		List<MenuItem> GetCheckMenuItems(int chk_seq);
		List<Tender>GetCheckTenders(int chk_seq);
		List<Discount> GetCheckDiscounts(int chk_seq);
		List<Surcharge> GetCheckSurcharges(int chk_seq);
	}
}
