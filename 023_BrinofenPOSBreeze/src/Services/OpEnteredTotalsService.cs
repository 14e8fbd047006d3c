/*
 * Passes a date and record type string to the OpEnteredTotals repository resolved through
 * IocHelper and returns its OpEnteredTotalsList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class OpEnteredTotalsService
    {
        public static OpEnteredTotalsList GetOpEnteredTotals(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetOpEnteredTotalsRepository().GetOpEnteredTotalsList(date, recordType);
        }
    }
}
