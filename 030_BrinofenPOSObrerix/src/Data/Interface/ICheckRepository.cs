/*
 * Declares reads of a CheckList by chk_seq or by trading day, and a status-bit test for one
 * chk_seq.
 */
using System;
using Brinofen.POS.Obrerix.BusinessObjects;

namespace Brinofen.POS.Obrerix.Data.Interface
{
	public interface ICheckRepository
	{
		CheckList GetCheck(long chk_seq);
		CheckList GetClosedChecksByDay(DateTime tradingDay);
		bool CheckStatus(long chk_seq, int statusBit);
	}
}
