namespace Brinofen.ARTS
{
    using System.Collections.Generic;

    /// <summary>
    /// The rows of one transaction, in the order they are written. While rows are built, ParentId
    /// holds the SequenceNo of the parent row; UpdateParentId turns it into the parent's
    /// SalesMainID once the rows have been inserted.
    /// </summary>
    public class SalesMainDetailList : List<SalesMainDetail>
    {
        /// <summary>
        /// The sequence number of the transaction's header row; a row added without its own
        /// sequence number takes this one.
        /// </summary>
        public int? SequenceNo { get; set; }

        public void AddSalesRecord(SalesMainDetail record)
        {
            if (record.SequenceNo == null)
                record.SequenceNo = SequenceNo;
            Add(record);
        }

        /// <summary>
        /// Points each row's ParentId (a parent SequenceNo, 0 or null for none) at the SalesMainID
        /// of the first other row with that SequenceNo; a parent that is not in the list gives
        /// null.
        /// </summary>
        public void UpdateParentId()
        {
            foreach (var record in this)
            {
                if (record.ParentId == null || record.ParentId == 0)
                    continue;
                var parent = Find(r => r != record && r.SequenceNo == record.ParentId);
                record.ParentId = parent != null ? parent.SalesMainID : (long?)null;
            }
        }
    }
}
