/*
 * Reads payment records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IPaymentsRepository
    {
        PaymentsList GetPaymentsList(DateTime date, string recordType);
    }
}
