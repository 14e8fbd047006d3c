/*
 * Turns one discount on a check into a single DIRECT_DISCOUNT financial sales-main row. The
 * constructor stores the discount's own figures and derives the tax flag. ToSalesMain takes the
 * transaction context from the given TldCheck: IDs, entity, register, clerk, poll date, version
 * and business day. It scales quantity, amount and tax by the check's Multiplier.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    public class TldDiscount {
        #region fields
        private long _parentId;
        private decimal _discountAmount;
        private int _discountQty;
        private string _discountName;
        private long _discountId;
        private decimal _discountTax;
        private int _applyTax;
        private string _additionalData2;
        private string _additionalData3;
        /// <summary>
        /// Not set by the constructor, so it stays 0 unless the caller assigns it before
        /// ToSalesMain.
        /// </summary>
        public int SequenceNo;

        #endregion

        #region ctors

        public TldDiscount(long discountId, 
            string discountName,
            int discountQty,
            decimal discountAmount,
            decimal discountTax,
            long parentId,
            string additionalData2,
            string additionalData3) {

            this._discountId = discountId;
            this._discountName = discountName;
            this._discountQty = discountQty;
            this._discountAmount = discountAmount;
            this._discountTax = discountTax;
            this._parentId = parentId;
            // For example, a tax of 0.50 gives 1, while 0 or -0.50 gives 0.
            this._applyTax = (this._discountTax > 0) ? 1 : 0;

            this._additionalData2 = additionalData2;
            this._additionalData3 = additionalData3;

        }
        #endregion

        public List<Sales> ToSalesMain(TldCheck checkInfo) {

            var salesMainList = new List<Sales>();
            // The amount is negated before scaling. A 5.00 discount with Multiplier 1 becomes
            // -5.00, and with Multiplier -1 it becomes 5.00. Tax and quantity are scaled without
            // negation. _additionalData3 goes in the twentieth argument, ahead of _additionalData2
            // in the twenty-second.
            salesMainList.Add(
                new Sales(
                        long.MinValue
                        , Sales.GetRecordType(SalesRecordType.Financial)
                        , checkInfo.TransactionId
                        , Sales.GetRecordType(FinancialRecordSubType.DIRECT_DISCOUNT)
                        , checkInfo.EntityId
                        , checkInfo.RegisterId
                        , checkInfo.PollDate
                        , this._discountQty * checkInfo.Multiplier
                        , (this._discountAmount * -1) * checkInfo.Multiplier
                        , checkInfo.ClerkId
                        , checkInfo.ClerkName
                        , ""
                        , 0
                        , this._discountId
                        , this._discountName
                        , SequenceNo
                        , 0
                        , this._applyTax
                        , (this._discountTax) * checkInfo.Multiplier
                        , this._additionalData3
                        , DateTime.Now
                        , this._additionalData2
                        , checkInfo.POSTransactionId
                        , checkInfo.TransactionVersion
                        , string.Empty
                        , this._parentId
                        , checkInfo.BusinessDay
                        , null));

            return salesMainList;
        }
    }
}
