/*
 * Builds a reversing copy of a SalesTransaction. Each original record becomes a new record with
 * count, amount, item tax and item discount negated, Synced reset to 0 and the version raised by
 * one. The reversed records are kept in a private list and exposed through Records, and
 * SetTransactionVersion can later overwrite every record's version with a single value.
 */
namespace Brinofen.POS.HomeService.BusinessObjects
{
    #region Nuget Packages (project)
    using System.Collections.Generic;
    using System.Linq;

    using Brinofen.POS.Common.Base.BusinessObjects;
    #endregion

    public class ReversedTransaction : ISalesTransaction
    {
        /// <summary>
        /// Filled once in the constructor; afterwards only SetTransactionVersion changes the
        /// records it holds.
        /// </summary>
        private readonly List<SalesItemRecord> _records = new List<SalesItemRecord>();

        public ReversedTransaction(SalesTransaction originalTransactions)
        {
            foreach (var record in originalTransactions.Records)
            {
                _records.Add(ReversedRecord(record));
            }
        }
        
        static SalesItemRecord ReversedRecord(SalesItemRecord salesItemRecord)
        {
            // For example, a record with count 2, amount 12.50 and version 3 becomes count -2,
            // amount -12.50 and version 4.
            var reversedRecord = new SalesItemRecord(salesItemRecord)
                                     {
                                         PollCount = salesItemRecord.PollCount * -1,
                                         PollAmount = salesItemRecord.PollAmount * -1,
                                         ItemTax = salesItemRecord.ItemTax * -1,
                                         ItemDiscount = salesItemRecord.ItemDiscount * -1,
                                         Synced = 0,
                                         TransactionVerion = salesItemRecord.TransactionVerion + 1,
                                     };

            return reversedRecord;
        }

        public bool IsValid()
        {
            // A reversed transaction never fails this validation.
            return true;
        }

        public IEnumerable<SalesItemRecord> Records
        {
            get { return _records; }
        }

        public void SetTransactionVersion(int transactionVersion)
        {
            foreach (var record in _records)
            {
                record.TransactionVerion = transactionVersion;
            }
        }

        public bool HasRecords()
        {
            return _records.Any();
        }
    }
}
