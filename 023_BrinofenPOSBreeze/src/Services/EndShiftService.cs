/*
 * Forwards a date and record type string unchanged to the end-shift repository and returns its
 * EndShiftList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class EndShiftService
    {
        public static EndShiftList GetEndShift(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetEndShiftRepository().GetEndShiftList(date, recordType);
        }
    }
}
