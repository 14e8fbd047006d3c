using System;
using System.Collections.Generic;
using Brinofen.Common.Collections;
using Brinofen.POS.Breeze.Services;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// The transactions one Process* step builds, saved together by <see cref="Insert"/>.
    /// </summary>
    [Serializable]
    public class SaleTransactionList : ValidatableList<SaleTransaction>
    {
        public SaleTransactionList() { }

        public SaleTransactionList(IEnumerable<SaleTransaction> collection) : base(collection) { }

        /// <summary>
        /// Writes each transaction's header and rows to tbSalesMain in one database transaction,
        /// unless the header is already there, and then records its source row in
        /// tbMxDEMTransaction so the readers skip it on the next poll. A transaction that fails to
        /// save is not recorded, so the next poll reads it again.
        /// </summary>
        public void Insert()
        {
            foreach (SaleTransaction sale in this)
            {
                SalesMainRecord header = sale.Header;
                if (SalesMainService.CheckExistSalesMain(header) || SalesMainService.InsertSalesMain(header, sale.RecordList))
                {
                    MxDEMTransactionService.InsertRecord(sale.Type, (int)header.TransactionID, header.PollDate, header.RegisterID, header.Shift, (short)header.ClerkID);
                }
            }
        }
    }
}
