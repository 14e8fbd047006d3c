/*
 * Passes a docket's seven identifying values to the account payment repository resolved through
 * IocHelper and returns its AcctPaymentList, which is null if the read failed without rethrowing.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class AcctPaymentService
    {
        public static AcctPaymentList GetAcctPayment(short site,
            DateTime date,
            DateTime time,
            int posID,
            short shift,
            short operatorID,
            int docket)
        {
            return IocHelper.BreezeFactory.GetAcctPaymentRepository().GetAcctPaymentList(site, date, time, posID, shift, operatorID, docket);
        }
    }
}
