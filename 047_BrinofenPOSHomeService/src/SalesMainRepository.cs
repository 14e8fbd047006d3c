/*
 * Reads and writes rows of the tbSalesMain table in SQL Server. A transaction is stored as several
 * rows sharing a POSTransactionID and a TransactionVersion, one row per SalesItemRecord. Writes go
 * through PersistTransaction, which inserts all the rows inside one SQL transaction. Reads look up
 * the newest version, its stored update time, or whether a drawer or close record already exists.
 * Every method opens and disposes its own connection from the stored connection string, so no
 * connection or transaction is shared across calls. ReadType and ReadNullableFloat are also used
 * by SalesItemFactory to map result rows.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Text;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Base.BusinessObjects;
using RENVATEC.Utilities;

namespace Brinofen.POS.HomeService
{
    public class SalesMainRepository
    {
        private readonly string _connectionString;

        public SalesMainRepository(string connectionString)
        {
            _connectionString = connectionString;
        }

        /// <summary>
        /// All rows of one transaction are inserted in a single SQL transaction, so a partial set
        /// is never committed; on any failure it rolls back and returns false, throwing
        /// nothing.
        /// </summary>
        public bool PersistTransaction(ISalesTransaction salesTransaction)
        {
            using (var connection = new SqlConnection(_connectionString))
            {
                connection.Open();
                var transaction = connection.BeginTransaction();

                try
                {
                    // An empty Records collection commits an empty transaction and still returns
                    // true.
                    foreach (var saleItem in salesTransaction.Records)
                    {
                        Insert(saleItem, connection, transaction);
                    }
                    transaction.Commit();
                }
                catch (SqlException)
                {
                    transaction.Rollback();
                    return false;
                }
                catch (Exception)
                {
                    transaction.Rollback();
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// The caller owns the open connection and the pending transaction. SqlClient refuses to
        /// run a command on a connection with a pending local transaction unless the command's
        /// Transaction is set, so it is assigned before executing.
        /// </summary>
        public void Insert(SalesItemRecord salesTransaction, SqlConnection connection, SqlTransaction transaction)
        {
            var insertCommand = GetSqlInsertCommand(salesTransaction, connection);
            insertCommand.Transaction = transaction;
            insertCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Builds a column list and a matching value list in lockstep. The sixteen fixed columns
        /// always appear, with DateAdded filled by the server's GetDate() rather than a parameter.
        /// Then one column is added per optional field that is not null. Each optional block
        /// appends to both lists in the same order, which keeps columns and values aligned; for
        /// example, a record whose only non-null optional fields are BusinessDay and PLUCode yields
        /// eighteen columns.
        /// </summary>
        private SqlCommand GetSqlInsertCommand(SalesItemRecord salesTransaction, SqlConnection connection)
        {
            var insertCommand = connection.CreateCommand();

            var columnsBuilder = new StringBuilder(
                "[RecordType] " +
                ",[TransactionID] " +
                ",[EntityID] " +
                ",[PollDate] " +
                ",[PollCount] " +
                ",[PollAmount] " +
                ",[ClerkID] " +
                ",[ClerkName] " +
                ",[CustomerID] " +
                ",[Synced] " +
                ",[ApplyTax] " +
                ",[ItemTax] " +
                ",[DateAdded] " +
                ",[SubTypeDescription] " +
                ",[POSTransactionID] " +
                ",[TransactionVersion]");

            var valuesBuilder = new StringBuilder(
                    "@RecordType " +
                    ",@TransactionID " +
                    ",@EntityID " +
                    ",@PollDate " +
                    ",@PollCount " +
                    ",@PollAmount " +
                    ",@ClerkID " +
                    ",@ClerkName " +
                    ",@CustomerID " +
                    ",@Synced " +
                    ",@ApplyTax " +
                    ",@ItemTax " +
                    ",GetDate()" +
                    ",@SubTypeDescription " +
                    ",@POSTransactionID" +
                    ",@TransactionVersion"
                );
            // Stores the EnumUtils class name, the same string GetRecordTypeFromDescription
            // matches when the row is read back.
            insertCommand.Parameters.AddWithValue("@RecordType", EnumUtils<SalesRecordType>.GetClassName(salesTransaction.RecordType));
            insertCommand.Parameters.AddWithValue("@TransactionId", salesTransaction.TransactionId);
            insertCommand.Parameters.AddWithValue("@EntityID", salesTransaction.EntityId);
            insertCommand.Parameters.AddWithValue("@PollDate", salesTransaction.PollDate);
            insertCommand.Parameters.AddWithValue("@PollCount", salesTransaction.PollCount);
            insertCommand.Parameters.AddWithValue("@PollAmount", salesTransaction.PollAmount);
            insertCommand.Parameters.AddWithValue("@ClerkID", salesTransaction.ClerkId);
            // A null string is sent as DBNull.Value so the column receives SQL NULL.
            insertCommand.Parameters.AddWithValue("@ClerkName", (object)salesTransaction.ClerkName ?? DBNull.Value);
            insertCommand.Parameters.AddWithValue("@CustomerID", (object)salesTransaction.CustomerId ?? DBNull.Value);
            insertCommand.Parameters.AddWithValue("@Synced", salesTransaction.Synced);
            insertCommand.Parameters.AddWithValue("@ApplyTax", salesTransaction.ApplyTax);
            insertCommand.Parameters.AddWithValue("@ItemTax", salesTransaction.ItemTax);
            insertCommand.Parameters.AddWithValue("@SubTypeDescription", (object)salesTransaction.SubTypeDescription ?? DBNull.Value);
            insertCommand.Parameters.AddWithValue("@POSTransactionID", salesTransaction.POSTransactionId);
            insertCommand.Parameters.AddWithValue("@TransactionVersion", salesTransaction.TransactionVerion);

            if (salesTransaction.BusinessDay != null)
            {
                insertCommand.Parameters.AddWithValue("@BusinessDay", salesTransaction.BusinessDay);
                valuesBuilder.Append(", @BusinessDay");
                columnsBuilder.Append(", BusinessDay");
            }

            if (salesTransaction.RecordSubType != null)
            {
                insertCommand.Parameters.AddWithValue("@RecordSubType", salesTransaction.RecordSubType);
                valuesBuilder.Append(", @RecordSubType");
                columnsBuilder.Append(", RecordSubType");
            }

            if (salesTransaction.RegisterId != null)
            {
                insertCommand.Parameters.AddWithValue("@RegisterId", salesTransaction.RegisterId);
                valuesBuilder.Append(", @RegisterId");
                columnsBuilder.Append(", RegisterId");
            }

            if (salesTransaction.ItemDiscount != null)
            {
                insertCommand.Parameters.AddWithValue("@ItemDiscount", salesTransaction.ItemDiscount);
                valuesBuilder.Append(", @ItemDiscount");
                columnsBuilder.Append(", ItemDiscount");
            }

            if (salesTransaction.PLUCode != null)
            {
                insertCommand.Parameters.AddWithValue("@PLUCode", salesTransaction.PLUCode);
                valuesBuilder.Append(", @PLUCode");
                columnsBuilder.Append(", PLUCode");
            }

            if (salesTransaction.PLUCodeID != null)
            {
                insertCommand.Parameters.AddWithValue("@PLUCodeID", salesTransaction.PLUCodeID);
                valuesBuilder.Append(", @PLUCodeID");
                columnsBuilder.Append(", PLUCodeID");
            }

            if (salesTransaction.SequenceNo != null)
            {
                insertCommand.Parameters.AddWithValue("@SequenceNo", salesTransaction.SequenceNo);
                valuesBuilder.Append(", @SequenceNo");
                columnsBuilder.Append(", SequenceNo");
            }

            if (salesTransaction.Flag != null)
            {
                insertCommand.Parameters.AddWithValue("@Flag", salesTransaction.Flag);
                valuesBuilder.Append(", @Flag");
                columnsBuilder.Append(", Flag");
            }

            if (salesTransaction.PriceLevel != null)
            {
                insertCommand.Parameters.AddWithValue("@PriceLevel", salesTransaction.PriceLevel);
                valuesBuilder.Append(", @PriceLevel");
                columnsBuilder.Append(", PriceLevel");
            }

            // A record whose fields came from LoadLatestTransaction has a null MicrosId, since
            // that query doesn't select the column, so this block adds nothing for it.
            if (salesTransaction.MicrosId != null)
            {
                insertCommand.Parameters.AddWithValue("@MicrosId", salesTransaction.MicrosId);
                valuesBuilder.Append(", @MicrosId");
                columnsBuilder.Append(", MicrosId");
            }

            if (salesTransaction.ParentId != null)
            {
                insertCommand.Parameters.AddWithValue("@ParentId", salesTransaction.ParentId);
                valuesBuilder.Append(", @ParentId");
                columnsBuilder.Append(", ParentId");
            }

            // Only column and parameter names, all fixed within this method, are spliced into the
            // SQL text; every record value travels as a parameter.
            insertCommand.CommandText = string.Format("INSERT INTO [tbSalesMain] ({0}) VALUES ({1})", columnsBuilder, valuesBuilder);

            return insertCommand;
        }

        /// <summary>
        /// The stored update time is held as text in the PLUCode column of a header ('H') or close
        /// ('C') row. The newest version wins, and within one version 'C' sorts before 'H'. An
        /// empty PLUCode is replaced by the server's current time in style 121, the yyyy-MM-dd
        /// HH:mm:ss.fff layout parsed below, so such a row looks just updated and
        /// GetTransactionStatus usually finds it Persisted. No matching row gives null.
        /// </summary>
        public DateTime? UpdatedTime(SalesItemRecord headerRecord)
        {
            using (var connection = new SqlConnection(_connectionString))
            {
                using (var sqlCmd = new SqlCommand { Connection = connection })
                {
                    sqlCmd.Connection.Open();

                    //This value is stored under the field "PLUCode"
                    sqlCmd.CommandText =
                        "select top 1 " +
                        "case when PLUCode = '' then CONVERT(nvarchar(30),getdate(),121) " +
                        "else PLUCode end " +
                        "as UpdateTime " +
                        "from tbSalesMain " +
                        "where POSTransactionID = @POSTransactionID and RecordType in ('H', 'C') " + //Header Or Close
                        "order by TransactionVersion desc, RecordType asc";
                    sqlCmd.Parameters.AddWithValue("@POSTransactionID", (object)headerRecord.POSTransactionId ?? DBNull.Value);

                    var reader = sqlCmd.ExecuteReader();
                    if (reader.Read())
                    {
                        try
                        {
                            // ParseExact throws on any other layout, and the catch turns that into
                            // null, which GetTransactionStatus treats as not yet stored.
                            return DateTime.ParseExact(ReadType<string>(reader, "UpdateTime"), "yyyy-MM-dd HH:mm:ss.fff", null);
                        }
                        catch
                        {
                            return (DateTime?)null;
                        }
                    }
                }
            }
            return (DateTime?)null;
        }

        /// <summary>
        /// MAX over no matching rows still returns one row holding NULL, so an unknown
        /// POSTransactionID yields null from the read rather than from the final return.
        /// </summary>
        public int? LatestRefundVersion(SalesItemRecord refundRecord)
        {
            using (var connection = new SqlConnection(_connectionString))
            {
                using (var sqlCmd = new SqlCommand { Connection = connection })
                {
                    sqlCmd.Connection.Open();

                    sqlCmd.CommandText =
                        "select Max(TransactionVersion) as Version from [tbSalesMain] " +
                        "where POSTransactionID = @POSTransactionID and RecordSubType = 'Refund'";
                    sqlCmd.Parameters.AddWithValue("@POSTransactionID", (object)refundRecord.POSTransactionId ?? DBNull.Value);

                    var reader = sqlCmd.ExecuteReader();
                    if (reader.Read())
                    {
                        return ReadType<int?>(reader, "Version");
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// A common table expression finds the highest TransactionVersion for the POSTransactionID,
        /// then every row of that version is read in SalesMainId order. No stored rows gives an
        /// empty SalesTransaction. MicrosId isn't selected, so SalesItemFactory falls back to null
        /// for it.
        /// </summary>
        public SalesTransaction LoadLatestTransaction(SalesItemRecord headerRecord)
        {
            var salesItems = new List<SalesItemRecord>();

            using (var connection = new SqlConnection(_connectionString))
            {
                var sqlCmd = new SqlCommand { Connection = connection };

                sqlCmd.Connection.Open();

                sqlCmd.CommandText =
                    "with LatestTransaction(TransactionVersion) AS " +
                    "( " +
                    "    select MAX(TransactionVersion)" +
                    "from [tbSalesMain]  " +
                    "where POSTransactionID = @POSTransactionID) " +
                    "select " +
                    "[SalesMainID] " +
                    ",[RecordType] " +
                    ",[TransactionID] " +
                    ",[RecordSubType] " +
                    ",[EntityID] " +
                    ",[RegisterID] " +
                    ",[PollDate] " +
                    ",[PollCount] " +
                    ",[PollAmount] " +
                    ",[ClerkID] " +
                    ",[ClerkName] " +
                    ",[CustomerID] " +
                    ",[Synced] " +
                    ",[PLUCodeID] " +
                    ",[PLUCode] " +
                    ",[SequenceNo] " +
                    ",[Flag] " +
                    ",[ApplyTax] " +
                    ",[ItemTax] " +
                    ",[PriceLevel] " +
                    ",[DateAdded] " +
                    ",[SubTypeDescription] " +
                    ",[POSTransactionID] " +
                    ",[TransactionVersion] " +
                    ",[SyncToken] " +
                    ",[ParentId] " +
                    ",[BusinessDay] " +
                    ",[ItemDiscount]" +
                    "from [tbSalesMain] " +
                    "where POSTransactionID = @POSTransactionID " +
                    "and transactionVersion = " +
                    "(select TransactionVersion from LatestTransaction) " +
                    "order by SalesMainId asc";
                sqlCmd.Parameters.AddWithValue("@POSTransactionID", (object)headerRecord.POSTransactionId ?? DBNull.Value);

                var reader = sqlCmd.ExecuteReader();

                ISalesItemFactory salesItemFactory = new SalesItemFactory();
                while (reader.Read())
                {
                    salesItems.Add(salesItemFactory.CreateSalesRow(reader));
                }

                reader.Close();
                connection.Close();
            }

            return new SalesTransaction(salesItems);
        }

        /// <summary>
        /// Goes through the value's text, so any numeric column type works; for example, a stored
        /// 2.5 becomes "2.5" and then 2.5f. DBNull gives null.
        /// </summary>
        public static float? ReadNullableFloat(SqlDataReader reader, string fieldName)
        {
            return reader[fieldName] == DBNull.Value ? (float?)null : float.Parse(reader[fieldName].ToString());
        }

        /// <summary>
        /// The cast is an unboxing cast, so T must match the column's CLR type exactly apart from
        /// nullability. An int column reads as int? but not as long?, which throws
        /// InvalidCastException. DBNull becomes null, which throws NullReferenceException when T is
        /// a non-nullable value type.
        /// </summary>
        public static T ReadType<T>(SqlDataReader reader, string fieldName)
        {
            return reader[fieldName] == DBNull.Value ? (T)(object)null : (T)reader[fieldName];
        }

        /// <summary>
        /// True when no row yet has this TransactionID and PollDate; HomeService uses it for loans,
        /// bleeds and close-outs alike. A null TransactionId is sent as NULL, which an equality
        /// test never matches, so the count is 0 and the answer is true. A null PollDate is
        /// compared as an empty string. COUNT(*) returns an int, so the cast holds.
        /// </summary>
        public bool DoesCashierCloseNeedPersisting(SalesItemRecord headerRecord)
        {
            using (var connection = new SqlConnection(_connectionString))
            {
                using (var sqlCmd = new SqlCommand { Connection = connection })
                {
                    sqlCmd.Connection.Open();

                    sqlCmd.CommandText =
                        "select Count(*) " +
                        "from [tbSalesMain] " +
                        "where TransactionID = @TransactionID and PollDate = @PollDate";
                    sqlCmd.Parameters.AddWithValue("@TransactionID", (object)headerRecord.TransactionId ?? DBNull.Value);
                    sqlCmd.Parameters.AddWithValue("@PollDate", headerRecord.PollDate ?? string.Empty);

                    return (int)sqlCmd.ExecuteScalar() == 0;
                }
            }
        }
    }
}
