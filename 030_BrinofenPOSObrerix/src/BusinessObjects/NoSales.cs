/*
 * Wraps a no-sale transaction. The inherited ToSalesMain emits the base header and one "C" row
 * tagged "NoSales", whose count and amount are always zero.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class NoSales : TransactionInfo
    {
        #region constructor

        public NoSales(Transaction info, int entityId) : base(info)
        {
            EntityId = entityId;
        }

        #endregion

        #region TransactionInfo Abstract Implementation

        protected override string GetRecordSubType()
        {
            return "NoSales";
        }
        #endregion

        #region NoSales specific information

        public int Count
        {
            // Zero regardless of the transaction, unlike Loan and Pickup, which count 1 when a
            // transaction is present.
            get { return 0;}
        }

        public decimal Amount
        {
            get { return 0; }
        }
        protected override List<Sales> ToSalesMainSpecific()
        {
            var sales = new List<Sales>();
            // The sequence and subtype are repeated in the later slots, the same layout as the
            // Loan and Pickup rows.
            sales.Add(new Sales(long.MinValue, "C", TransSeq, RecordSubType, EntityId, RegisterId,  PollDate.ToString("yyyy-MM-dd HH:mm:ss"), Count, Amount, ClerkId, ClerkName, string.Empty, 0, long.MinValue, string.Empty, 0, 0, 0, decimal.Zero, string.Empty, DateTime.Now, RecordSubType, TransSeq, 0, string.Empty, long.MinValue, BusinessDay, null));
            return sales;
        }
        #endregion
    }
}
