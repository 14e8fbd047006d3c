/*
 * Emits a check's tax total as one "F" row tagged "Tax" and attached to the check. ToSalesMain is
 * overridden to skip the base header. Sequence, entity, register, clerk, poll date and business
 * day come from the check, and only TaxTotal comes from the transaction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class Tax : TransactionInfo
    {
        /// <summary>
        /// The check the row is built from; it must be non-null when ToSalesMain runs.
        /// </summary>
        readonly Check _checkInfo;

        public Tax(Transaction info, Check checkInfo)
            : base(info)
        {
            this._checkInfo = checkInfo;
        }

        private int Count
        {
            get
            {
                // 1 for a present transaction, 0 otherwise; the row carries this count even when
                // the tax total is zero.
                return (Info != null) ? 1 : 0;
            }
        }
        private decimal Amount
        {
            get
            {
                return (Info != null) ? Info.TaxTotal : 0;
            }
        }

        #region TransactionInfo Abstract implementation

        protected override string GetRecordSubType()
        {
            return "Tax";
        }


        public override List<Sales> ToSalesMain()
        {
            return ToSalesMainSpecific();
        }


        protected override List<Sales> ToSalesMainSpecific()
        {
            // A row is produced even for zero tax, unlike Rounding, which returns an empty list
            // for a zero amount. A missing register or clerk id becomes 0.
            var salesMain = new List<Sales>();
            salesMain.Add(new Sales
                (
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
                    );
            return salesMain;
        }

        #endregion
    }
}
