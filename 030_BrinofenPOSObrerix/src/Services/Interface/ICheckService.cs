/*
 * Declares service reads of a check's details, of closed checks for a trading day, and of one
 * Check by chk_seq.
 */
using Brinofen.POS.Obrerix.BusinessObjects;
using System;

namespace Brinofen.POS.Obrerix.Services.Interface
{
	public interface ICheckService
	{
		DetailList GetCheckDetails(int chk_seq);
		CheckList GetClosedChecksByDay(DateTime tradingDay);
		Check GetCheckByCheckSeq(int chk_seq);
	}
}
