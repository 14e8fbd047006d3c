/*
 * Forwards a date and record type string to the end-of-day repository resolved through IocHelper.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class EndDayService
    {
        public static EndDayList GetEndDay(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetEndDayRepository().GetEndDayList(date, recordType);
        }
    }
}
