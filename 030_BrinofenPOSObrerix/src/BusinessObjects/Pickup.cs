/*
 * Wraps a drawer-skim transaction. The inherited ToSalesMain gives the base header followed by one
 * "C" row tagged "DrawerSkim".
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class Pickup : TransactionInfo
    {
        #region Constructor

        public Pickup(Transaction info, int entityId)
            : base(info)
        {
            EntityId = entityId;
        }
        #endregion

        #region Pickup specific information

        public int Count
        {
            // 1 when a transaction is present, else 0.
            get { return (Info != null) ? 1 : 0; }
        }

        public decimal Amount
        {
            get
            {
                // Reads the same loan_pickup_ttl field as Loan, so only the subtype string
                // distinguishes a pickup row from a loan row.
                return (Info != null) ? Info.loan_pickup_ttl : 0;
            }
        }
        #endregion

        #region TransactionInfo Abstract implementation

        protected override string GetRecordSubType()
        {
            return "DrawerSkim";
        }



        protected override List<Sales> ToSalesMainSpecific()
        {
            var sales = new List<Sales>();
            // Uses the same slot layout as the Loan row.
            sales.Add(new Sales(long.MinValue, "C", TransSeq, RecordSubType, EntityId, RegisterId, PollDate.ToString("yyyy-MM-dd HH:mm:ss"), Count, Amount, ClerkId, ClerkName, string.Empty, 0, long.MinValue, string.Empty, 0, 0, 0, decimal.Zero, string.Empty, DateTime.Now, RecordSubType, TransSeq, 0, string.Empty, long.MinValue, BusinessDay, null));            return sales;
        }

        #endregion
    }
}
