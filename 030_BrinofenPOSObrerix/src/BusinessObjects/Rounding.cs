/*
 * Emits a rounding adjustment as a sales row attached to its check rather than to the transaction.
 * The check supplies sequence, entity, register, clerk, poll date and business day, and the
 * transaction supplies only the rounding amount. ToSalesMain is overridden to skip the base
 * header. No row at all is produced when the amount is zero.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class Rounding : TransactionInfo
    {
        /// <summary>
        /// The check this instance is attached to; every row field except count and amount comes
        /// from it.
        /// </summary>
        readonly Check _checkInfo;
        public Rounding(Transaction info, Check checkInfo)
            : base(info)
        {
            this._checkInfo = checkInfo;
        }
        private int Count
        {
            get
            {
                return (Info != null) ? 1 : 0;
            }
        }
        private decimal Amount
        {
            get
            {
                return (Info != null) ? Info.Rounding : 0;
            }
        }

        #region TransactionInfo Abstract implementation

        protected override string GetRecordSubType()
        {
            return "Rounding";
        }

        public override List<Sales> ToSalesMain()
        {
            return ToSalesMainSpecific();
        }

        protected override List<Sales> ToSalesMainSpecific()
        {
            // A zero amount, which includes the case of no transaction, yields an empty list.
            // Unlike the base rows, PollDate is passed on from the check as it is rather than
            // formatted here.
            return (this.Amount == 0) ? new List<Sales>() : 
                new List<Sales> { 
                new Sales(
                    long.MinValue, 
                "F", 
                    this._checkInfo.chk_seq, 
                    RecordSubType,
                this._checkInfo.EntityId, 
                    this._checkInfo.RegisterId ?? 0, 
                this._checkInfo.PollDate,
                    this.Count, 
                    this.Amount,
                this._checkInfo.ClerkId ?? 0, 
                    this._checkInfo.ClerkName,
                    string.Empty, 
                    0, 
                    long.MinValue, 
                    string.Empty, 
                    0, 
                    0, 
                    0, 
                    decimal.Zero, 
                string.Empty, 
                    DateTime.Now,
                    RecordSubType, 
                    this._checkInfo.chk_num, 
                    0, 
                    string.Empty, 
                    long.MinValue, 
                    this._checkInfo.BusinessDay, 
                    null)
                  };
        }

        #endregion
    }
}
