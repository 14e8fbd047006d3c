/*
 * Forwards a date and record type string to the pay-in repository and returns its PayInList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class PayInService
    {
        public static PayInList GetPayIn(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetPayInRepository().GetPayInList(date, recordType);
        }
    }
}
