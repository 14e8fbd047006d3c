/*
 * Base for transaction wrappers that turn one POS transaction into sales rows. ToSalesMain builds
 * a header row from the transaction's sequence, register, clerk and times, then appends the
 * subclass's rows from ToSalesMainSpecific. Subclasses that attach to a check override ToSalesMain
 * to drop the header. The subtype string comes from GetRecordSubType on each read.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public abstract class TransactionInfo
    {
        /// <summary>
        /// Info returns it as given, but TransSeq, RegisterId, ClerkId, ClerkName, PollDate and
        /// BusinessDay read it directly and need it to be set.
        /// </summary>
        private readonly Transaction _info;

        #region Constructor

        protected TransactionInfo(Transaction info)
        {
            this._info = info;
        }

        #endregion

        #region Abstract methods

        protected abstract string GetRecordSubType();

        protected abstract List<Sales> ToSalesMainSpecific();
       
        #endregion

        #region Common

        /// <summary>
        /// Gets the entity id.
        /// </summary>
        /// <value>entity id.</value>
        public int EntityId { get; protected set; }

        public Transaction Info
        {
            get { return this._info; }
        }

        public int TransSeq
        {
            get { return _info.trans_seq; }
        }

        public int RegisterId
        {
            // A missing register or clerk id becomes 0 rather than null.
            get { return (_info.RegisterId.HasValue) ? _info.RegisterId.Value : 0; }
        }

        public int ClerkId
        {
            get { return (_info.ClerkId.HasValue) ? _info.ClerkId.Value : 0; }
        }

        public string ClerkName
        {
            get { return _info.emplname; }
        }

        public DateTime PollDate
        {
           get { return _info.end_time; }
        }

        public DateTime BusinessDay
        {
            get { return _info.business_date; }
        }

        

        #endregion

        #region Convert To Sales

        public string RecordSubType
        {
            get { return GetRecordSubType(); }
        }

        public virtual List<Sales> ToSalesMain()
        {
            // The header has zero count and amount, and an empty string in the slot where subclass
            // rows repeat their subtype.
            List<Sales> salesMain = new List<Sales>
            {
                new Sales(long.MinValue,"H", TransSeq, RecordSubType, EntityId, RegisterId, 
                    PollDate.ToString("yyyy-MM-dd HH:mm:ss"), 0, decimal.Zero, ClerkId, ClerkName, String.Empty,
                            0, 0, String.Empty, 0, 0, 0, decimal.Zero, String.Empty, DateTime.Now, String.Empty, TransSeq,0, String.Empty, long.MinValue, BusinessDay, null)
            };
            salesMain.AddRange(ToSalesMainSpecific());

            return salesMain;
        }
        #endregion
    }
}
