/*
 * Declares a repository that first lists header SalesItemRecords from a start date, then loads the
 * full ISalesTransaction for each header.
 */
using System;
using System.Collections.Generic;
using Brinofen.POS.Common.Base.BusinessObjects;

namespace Brinofen.POS.HomeService.POSDataAccess
{
    public interface IAccessRepository
    {
        /// <summary>
        /// Sales headers come back as a List; the other header queries return IEnumerable.
        /// </summary>
        List<SalesItemRecord> GetSalesHeaderTransactions(DateTime startDate);
        ISalesTransaction GetTransactionFor(SalesItemRecord headerRecord);
        IEnumerable<SalesItemRecord> GetDrawerLoanHeaderTransactions(DateTime startDate);
        IEnumerable<SalesItemRecord> GetDrawerBleedHeaderTransactions(DateTime startDate);
        IEnumerable<SalesItemRecord> GetCashierCloseOutHeaderTransactions(DateTime startDate);
        /// <summary>
        /// Expects a header from GetDrawerLoanHeaderTransactions.
        /// </summary>
        ISalesTransaction GetDrawerLoanTransactionsFor(SalesItemRecord headerRecord);
        ISalesTransaction GetDrawerBleedTransactionsFor(SalesItemRecord headerRecord);
        ISalesTransaction GetCashierCloseTransactionsFor(SalesItemRecord headerRecord);
    }
}
