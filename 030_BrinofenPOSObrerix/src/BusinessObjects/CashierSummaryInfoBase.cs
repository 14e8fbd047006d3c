/*
 * Cashier-level summary record: it adds cashier id and name to the base poll values, builds its
 * transaction id from a generation code, the cashier id and the poll time, and uses the cashier id
 * as its POS transaction id.
 */
using System;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public abstract class CashierSummaryInfoBase : SummaryInfoRecordBase
    {
        #region Constructor

        public CashierSummaryInfoBase(DateTime businessDay, DateTime pollDate, decimal pollAmount, double pollCount,
                                      int cashierId, string cashierName) : base(businessDay, pollDate, pollAmount,
                                                                                pollCount)
        {
            CashierId = cashierId;
            CashierName = cashierName;
        }

        #endregion

        public override long TransactionId
        {
            get
            {
                // The parts are joined as digits, e.g. code 3 and cashier 12 give "312" followed
                // by the 14-digit poll timestamp; if the result exceeds long range or holds a
                // minus sign from a negative cashier id, TryParse fails, the error is logged and
                // -1 is returned.
                var toConvert = string.Format("{0}{1}{2}", IdGenerationCode, CashierId,
                                              _pollDate.ToString(@"yyyyMMddHHmmss"));

                if (long.TryParse(toConvert, out _transId))
                    return _transId;
                MxLogger.LogError(MxLogger.LogCategory.POS,"Cashier TransactionId error : cannot convert business day to transaction id for string : {0}",
                                    toConvert);
                return -1;
            }
        }

        public override long PosTransactionId
        {
            get { return CashierId; }
        }
    }
}
