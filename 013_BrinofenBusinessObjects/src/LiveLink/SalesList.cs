using System;
using System.Collections.Generic;
using System.Data;

using Brinofen.Common.Collections;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// The records of one POS transaction, with the header values taken from the records added
    /// through AddSalesRecord.
    /// </summary>
    [Serializable]
    public class SalesList : ValidatableList<Sales>
    {
        public int EntityID { get; set; }
        public DateTime BusinessDate { get; set; }
        public int RegisterID { get; set; }
        public long TransactionID { get; set; }
        public int SequenceNo { get; set; }

        public SalesList()
        {
        }

        public SalesList(IEnumerable<Sales> collection)
            : base(collection)
        {
        }

        public SalesList(IDataReader reader, bool closeAfterRead)
        {
            while (reader.Read())
                Add(new Sales(reader, false));

            if (!reader.IsClosed && closeAfterRead)
                reader.Close();
        }

        public SalesList(IDataReader reader)
            : this(reader, true)
        {
        }

        /// <summary>
        /// Adds the record and takes its entity, register, transaction and business day as the
        /// list's header values. A null record is skipped.
        /// </summary>
        public void AddSalesRecord(Sales salesRecord)
        {
            if (salesRecord == null)
                return;

            EntityID = salesRecord.EntityID;
            RegisterID = salesRecord.RegisterID;
            TransactionID = salesRecord.TransactionID;
            BusinessDate = salesRecord.BusinessDay;
            Add(salesRecord);
        }

        /// <summary>
        /// Adds the record unless both its count and its amount are zero.
        /// </summary>
        public void AddNoneZero(Sales salesRecord)
        {
            if (salesRecord != null && (salesRecord.PollCount != 0 || salesRecord.PollAmount != 0))
                Add(salesRecord);
        }

        public void SetVersionNumber(int versionNumber)
        {
            foreach (var sales in this)
                sales.TransactionVersion = versionNumber;
        }

        public void SetSyncedStatus(int synced)
        {
            foreach (var sales in this)
                sales.Synced = synced;
        }

        /// <summary>
        /// Gives each record whose ParentItemNumber is set the SalesMainID of the record with that
        /// ItemNumber, so it runs after the records were inserted and have their ids.
        /// </summary>
        public void UpdateParentId()
        {
            foreach (var sales in this)
            {
                if (sales.ParentItemNumber == 0)
                    continue;

                var parent = Find(s => s.ItemNumber == sales.ParentItemNumber);
                if (parent != null)
                    sales.ParentId = parent.SalesMainID;
            }
        }
    }
}
