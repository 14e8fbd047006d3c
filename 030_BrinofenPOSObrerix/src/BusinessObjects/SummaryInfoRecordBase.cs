/*
 * Base for summary records that become a header and a detail sales row sharing one derived id.
 * Subclass constructors pass business day, poll time, amount and count, then set RecordSubType and
 * IdGenerationCode, which TransactionId reads on every call. Both rows carry the poll time minus
 * one second, the cashier fields and the business day. Only the detail row carries the poll count
 * and amount.
 */
using System;
using System.Collections.Generic;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;


namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public abstract class SummaryInfoRecordBase
    {
        #region protected
        private DateTime _businessDay;
        protected readonly DateTime _pollDate;
        private readonly decimal _pollAmount;
        private readonly double _pollCount;
        /// <summary>
        /// Overwritten on each TransactionId read, so it holds the last parsed id.
        /// </summary>
        protected long _transId;
        #endregion

        /// <summary>
        /// Set by the shown subclass constructors; it tags both rows and fills two slots in each.
        /// </summary>
        public string RecordSubType;
        /// <summary>
        /// Leading digit of TransactionId. If it is left at 0, parsing drops the leading zero and
        /// the id has only 14 digits.
        /// </summary>
        public int IdGenerationCode;

        /// <summary>
        /// Virtual so that a subclass can supply a different value for the rows' later id slot; by
        /// default it equals TransactionId.
        /// </summary>
        public virtual long PosTransactionId
        {
            get { return  TransactionId; }
        }

        #region Common
        public virtual long TransactionId
        {
            get
            {
                // Example: code 5 followed by the 14-digit poll time gives a 15-digit id starting
                // with 5. Code 6 at the same poll time differs only in that first digit.
                string str = string.Format("{0}{1}", IdGenerationCode, _pollDate.ToString("yyyyMMddHHmmss"));
                if (Int64.TryParse((str), out _transId))
                {
                    return _transId;
                }
                MxLogger.LogError(MxLogger.LogCategory.SPP, "TransactionId error : cannot convert to transaction id for string : {0}", str);
                return -1;
                
            }
        }

       
        #region CashierSummaryRecords

        /// <summary>
        /// Defaults to int.MinValue, with an empty name, when no cashier is assigned; both go into
        /// the clerk slots of each row.
        /// </summary>
        public int CashierId = int.MinValue;

        public string CashierName = string.Empty;

        #endregion CashierSummaryRecords
       

        #region Constructor

        protected SummaryInfoRecordBase(DateTime businessDay,DateTime pollDate,decimal pollAmount,double pollCount)
        {
            _businessDay = businessDay;
            _pollDate = pollDate;
            _pollAmount = pollAmount;
            _pollCount = pollCount;
        }
        #endregion


        #endregion

        #region Convert To Sales
        /// <summary>
        /// The header always has count 0, amount 0 and 0 in the 16th slot, while the detail has the
        /// poll values and 1 there. Example: a poll time of 23:00:00 is written as 22:59:59 on both
        /// rows.
        /// </summary>
        public List<Sales> ToSalesMain(int entityId)
        {
            List<Sales> salesMain = new List<Sales>();

            //insert the header record for all sumamry information
            salesMain.Add(new Sales(
                      long.MinValue,
                      "H",
                      TransactionId, 
                      RecordSubType, 
                      entityId, 
                      0, 
                      _pollDate.AddSeconds(-1).ToString("yyyy-MM-dd HH:mm:ss"), 
                      0,
                      decimal.Zero,
                    CashierId, 
                    CashierName, 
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
                PosTransactionId,
                    0, 
                  string.Empty, 
                  long.MinValue, 
                    _businessDay, 
                  null)     );

            

            salesMain.Add(new Sales(
                      long.MinValue,
                "C", 
                      TransactionId, 
                      RecordSubType, 
                      entityId,
                      0, 
                      _pollDate.AddSeconds(-1).ToString("yyyy-MM-dd HH:mm:ss"), 
                      _pollCount,
                      _pollAmount,
                    CashierId,
                    CashierName,
                    string.Empty, 
                    0, 
                    long.MinValue,
                    string.Empty, 
                    1, 
                    0, 
                    0,
                decimal.Zero,
                    string.Empty, 
                DateTime.Now, 
                RecordSubType, 
                PosTransactionId, 
                    0, 
                 string.Empty, 
                 long.MinValue, 
                    _businessDay, 
                 null));
            
            return salesMain;
        }
        #endregion
    }
}
