/*
 * Forwards a date and record type string to the pay-out repository and returns its PayOutList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class PayOutService
    {
        public static PayOutList GetPayOut(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetPayOutRepository().GetPayOutList(date, recordType);
        }
    }
}
