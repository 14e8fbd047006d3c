/*
 * Forwards a date and record type string to the start-shift repository and returns its
 * StartShiftList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class StartShiftService
    {
        public static StartShiftList GetStartShift(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetStartShiftRepository().GetStartShiftList(date, recordType);
        }
    }
}
