/*
 * Reads and writes clock records in tbSalesMain over the connection string it was given.
 * LoadTransaction finds the rows matching a record's entity, record type and POSTransactionID, and
 * rebuilds them as minimal records holding only those keys and their RecordSubType.
 * PersistTransaction inserts every record of a transaction through SalesMainService inside one SQL
 * transaction and commits only after all inserts have run.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Globalization;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Base;
using Brinofen.POS.Common.Base.BusinessObjects;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.ACTAtek
{
    /// <summary>
    /// The clock's records in the local tbSalesMain: a record is known by its entity, record type and
    /// the clock's log id (POSTransactionID); a transaction's records are written in one SQL transaction.
    /// </summary>
    public class SalesMainRepository : ISalesMainRepository
    {
        private readonly string _connectionString;

        public SalesMainRepository(string connectionString)
        {
            _connectionString = connectionString;
        }

        public ISalesTransaction LoadTransaction(SalesItemRecord record)
        {
            var records = new List<SalesItemRecord>();
            using (var connection = new SqlConnection(_connectionString))
            using (var command = new SqlCommand("SELECT RecordSubType FROM tbSalesMain WHERE EntityID = @EntityID AND RecordType = @RecordType AND POSTransactionID = @POSTransactionID", connection))
            {
                command.Parameters.AddWithValue("@EntityID", record.EntityId);
                // The record type is stored as the enum's class-name string, so the same
                // conversion must be used here and in PersistTransaction for the lookup to match.
                command.Parameters.AddWithValue("@RecordType", EnumUtils<SalesRecordType>.GetClassName(record.RecordType));
                command.Parameters.AddWithValue("@POSTransactionID", record.POSTransactionId);
                connection.Open();
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        records.Add(new SalesItemRecord { RecordType = record.RecordType, RecordSubType = reader.GetString(0), EntityId = record.EntityId, POSTransactionId = record.POSTransactionId });
            }
            return new SalesTransaction(records);
        }

        public bool PersistTransaction(ISalesTransaction salesTransaction)
        {
            using (var connection = new SqlConnection(_connectionString))
            {
                connection.Open();
                using (var transaction = connection.BeginTransaction())
                {
                    foreach (var r in salesTransaction.Records)
                    {
                        // salesMainId starts null and is passed by ref for InsertSalesMainDetail
                        // to fill; nothing here reads it afterwards.
                        long? salesMainId = null;
                        // BusinessDay is parsed from its string with the current culture. A value
                        // that does not parse throws, Commit is never reached, and disposing the
                        // uncommitted SqlTransaction rolls back every insert already made.
                        SalesMainService.InsertSalesMainDetail(ref salesMainId, EnumUtils<SalesRecordType>.GetClassName(r.RecordType), r.TransactionId, r.RecordSubType, r.EntityId, r.RegisterId, r.PollDate,
                            (double?)r.PollCount, r.PollAmount, r.ClerkId, r.ClerkName, r.CustomerId, r.Synced, r.PLUCodeID, r.PLUCode, r.SequenceNo, r.Flag, r.ApplyTax, r.ItemTax, r.PriceLevel, DateTime.Now,
                            r.SubTypeDescription, r.POSTransactionId, r.TransactionVerion, null, r.ParentId, r.BusinessDay == null ? (DateTime?)null : DateTime.Parse(r.BusinessDay),
                            r.ItemDiscount, SqlXml.Null, transaction);
                    }
                    transaction.Commit();
                }
            }
            // Returns true whenever no exception escaped; failures show up as exceptions, not as
            // false.
            return true;
        }
    }
}
