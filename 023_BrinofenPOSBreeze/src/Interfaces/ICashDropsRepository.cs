/*
 * Reads cash drop records for a date and a record-type string, returning either all of them or
 * only the final ones.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface ICashDropsRepository
    {
		CashDropList GetCashDropsList(DateTime date, string recordType);
		CashDropList GetFinalCashDropsList(DateTime date, string recordType);
	}
}
