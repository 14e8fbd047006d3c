/*
 * Reads a drawer's transaction elements into Transaction objects, each with its detail lines.
 * ToSalesMain skips any transtype outside TransactionType. It writes the enum member's name as the
 * header text, for example PaidIn for transtype 3. It then appends the rows the detail list builds
 * from that type and the reason id.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    /// <summary>
    /// The kinds of drawer transaction (transtype); a drawer close is written as "CashierClose".
    /// </summary>
    public enum TransactionType
    {
        DrawerOpen = 1,
        DrawerClose = 2,
        PaidIn = 3,
        PaidOut = 4
    }

    /// <summary>
    /// The transactions of a drawer (transactions/transaction), each with its lines
    /// (transdetails/transdetail).
    /// </summary>
    [Serializable]
    public class TransactionList : ValidatableList<TransactionList.Transaction>
    {
        public TransactionList(XmlNodeList nodeList, EvralinDataCache cache)
        {
            foreach (XmlNode node in nodeList)
            {
                this.Add(new Transaction(node, cache));
            }
        }

        /// <summary>
        /// One list per transaction of a known type, keyed by its number: an "H" row, then its lines.
        /// </summary>
        public Dictionary<long, SalesMainList> ToSalesMain(int entityID, DateTime businessDate)
        {
            Dictionary<long, SalesMainList> result = new Dictionary<long, SalesMainList>();
            foreach (Transaction transaction in this)
            {
                // An absent transtype reads as int.MinValue, so it is skipped like any other
                // unknown code, and its details produce nothing.
                if (!Enum.IsDefined(typeof(TransactionType), transaction.transtype))
                    continue;

                TransactionType type = (TransactionType)transaction.transtype;
                SalesMainList records = new SalesMainList();
                // transnum fills two positions of the header, and the business date comes from the
                // caller rather than from the transaction's own transtime.
                records.Add(new SalesMain(null, "H", transaction.transnum, type.ToString(), entityID, 0, transaction.transtime, 0, 0, transaction.employeeid, string.Empty, string.Empty,
                    0, 0, string.Empty, 0, 0, 0, 0, string.Empty, null, string.Empty, transaction.transnum, 0, null, businessDate));
                records.AddRange(transaction.Details.ToSalesMain(type, transaction.reasonid));
                // The indexer replaces instead of throwing, so when two transactions share a
                // number only the later list is kept. For example, two transactions without a
                // transnum both key on long.MinValue.
                result[transaction.transnum] = records;
            }
            return result;
        }

        [Serializable]
        public class Transaction
        {
            public Transaction(XmlNode node, EvralinDataCache cache)
            {
                transnum = DataHelper.TryGetValueFromNode<long>(node, "transnum", long.MinValue);
                transtype = DataHelper.TryGetValueFromNode<int>(node, "transtype", int.MinValue);
                // reasonid stays null when absent and is handed to the detail rows unchanged.
                reasonid = DataHelper.TryGetValueFromNode<int?>(node, "reasonid", null);
                // Unlike transnum and transtype, a missing employeeid defaults to 0 rather than a
                // MinValue sentinel.
                employeeid = DataHelper.TryGetValueFromNode<int>(node, "employeeid", 0);
                transtime = DataHelper.TryGetValueFromNode<DateTime>(node, "transtime", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
                Details = new TransDetailList(node.SelectNodes("transdetails/transdetail"), cache);
            }

            public long transnum { get; private set; }

            public int transtype { get; private set; }

            public int? reasonid { get; private set; }

            public int employeeid { get; private set; }

            public DateTime transtime { get; private set; }

            public TransDetailList Details { get; private set; }
        }
    }
}
