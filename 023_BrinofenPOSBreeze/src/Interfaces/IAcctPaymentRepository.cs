/*
 * Contract for fetching the account payments of one transaction, identified by site, date, time,
 * POS, shift, operator and docket.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IAcctPaymentRepository
    {
        AcctPaymentList GetAcctPaymentList(short site, DateTime date, DateTime time, int posID, short shift
                                           , short operatorID, int docket);
    }
}
