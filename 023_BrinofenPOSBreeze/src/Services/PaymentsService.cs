/*
 * Forwards a date and record type string to the payments repository and returns its PaymentsList
 * unchanged.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class PaymentsService
    {
        public static PaymentsList GetPayments(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetPaymentsRepository().GetPaymentsList(date, recordType);
        }
    }
}
