/*
 * Writes rows to tbSalesMain and counts existing rows so callers can tell whether a poll was
 * already stored. The service layer first calls one of the two count checks, picked by the first
 * row's record type, then calls Insert once per row, all on one shared transaction. Insert turns
 * null strings into empty ones, fixes Synced at 0, stamps DateAdded with the local time and
 * forwards to InsertSalesMain, which runs the parameterised INSERT and reads back the new
 * identity. Every method given a transaction uses that transaction's connection and leaves it
 * open; without one it opens its own connection and closes it in finally.
 */
using System;
using System.Data;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using System.Data.SqlClient;
using Brinofen.POS.Evralin.BusinessObjects;

namespace Brinofen.POS.Evralin.Data
{
    public class SalesMainRepository
    {
        /// <summary>
        /// Returns the new SalesMainID, or 0 when no id came back. That includes the case where
        /// InsertSalesMain swallowed an exception, and SalesMainService treats any id of 0 or less
        /// as a failed row.
        /// </summary>
        public static long Insert(
            string recordType,
            long transactionID,
            string recordSubType,
            int entityID,
            int registerID,
            DateTime pollDate,
            double pollCount,
            decimal pollAmount,
            int clerkID,
            string clerkName,
            string customerID,
            long pluCodeID,
            string pluCode,
            int sequenceNo,
            int flag,
            int applyTax,
            decimal? itemTax,
            string priceLevel,
            string subTypeDescription,
            long posTransactionID,
            int transactionVersion,
            long? parentId,
            DateTime? businessDay,
            SqlTransaction transaction)
        {
            // Stays null unless InsertSalesMain reads the identity back successfully.
            long? id;
            // PollDate is sent as text in yyyy-MM-dd HH:mm:ss form, 19 characters, which fits the
            // 20-character parameter. Null strings become empty strings so those columns get ''
            // rather than NULL. The literal 0 fills Synced, DateTime.Now fills DateAdded and the
            // null fills SyncToken.
            InsertSalesMain(
                out id,
                recordType,
                transactionID,
                recordSubType ?? "",
                entityID,
                registerID,
                pollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                pollCount,
                pollAmount,
                clerkID,
                clerkName ?? "",
                customerID ?? "",
                0,
                pluCodeID,
                pluCode ?? "",
                sequenceNo,
                flag,
                applyTax,
                itemTax,
                priceLevel ?? "",
                DateTime.Now,
                subTypeDescription ?? "",
                posTransactionID,
                transactionVersion,
                null,
                parentId,
                businessDay,
                transaction);

            return id == null ? 0 : id.Value;
        }

        /// <summary>
        /// Counts header rows (RecordType 'H') that match entity, transaction, poll date, version
        /// and business day; a result above 0 means this version of the transaction is already
        /// stored. A failed query whose exception HandleException does not ask to rethrow returns
        /// 0, which reads the same as "not found".
        /// </summary>
        public static int CheckUniqueVersion_Scalar(long entityId, long transactionId, DateTime pollDate, long transactionVersion, DateTime businessDay, IDbTransaction transaction)
        {
            int ret = 0;
            string sql = @"SELECT COUNT(*) as Records
            FROM tbSalesMain
            WHERE EntityID=@EntityID
            AND TransactionID=@TransactionID
            AND PollDate=@PollDate
            AND TransactionVersion=@TransactionVersion
            AND BusinessDay=@BusinessDay
            AND RecordType='H'
";
            IDbConnection conn = null;
            // Without a transaction a fresh connection is opened here and closed in finally. With
            // one, the transaction's connection is borrowed and must stay open for the caller's
            // later commands.
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection();
                    conn.Open();
                }
                else
                {
                    conn = transaction.Connection;
                }
                // The transaction is attached to the command so the count runs inside it and sees
                // rows written earlier in the same uncommitted batch.
                IDbCommand command = DataHelper.CreateCommand(sql, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@EntityId", SqlDbType.BigInt, DataHelper.ParameterDbValue(entityId)));
                command.Parameters.Add(DataHelper.CreateParameter("@TransactionId", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionId)));
                command.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(pollDate)));
                command.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionVersion)));
                command.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                object scalar = command.ExecuteScalar();
                // COUNT(*) returns an integer, so the boxed value is unboxed straight to int. A
                // DBNull result maps to 0.
                ret = scalar == DBNull.Value ? 0 : (int)scalar;
            }
            catch (Exception x)
            {
                // Rethrows only when HandleException returns true; otherwise ret keeps 0 and the
                // caller sees no match.
                if (DataHelper.HandleException(x))
                {
                    throw;
                }
            }
            finally
            {
                // Only a connection opened by this method is closed here. A borrowed transaction
                // connection is left to whoever owns the transaction.
                if (transaction == null)
                {
                    DataHelper.CloseConnection(conn);
                }
            }
            return ret;
        }

        /// <summary>
        /// Runs the version check on its own connection, outside any transaction.
        /// </summary>
        public static int CheckUniqueVersion_Scalar(long entityId, long transactionId, DateTime pollDate, long transactionVersion, DateTime businessDay)
        {
            return CheckUniqueVersion_Scalar(entityId, transactionId, pollDate, transactionVersion, businessDay, null);
        }

        /// <summary>
        /// Counts rows of RecordType 'T' for the same entity, poll date, clerk, subtype and
        /// business day. SalesMainService uses this check instead of the version check when the
        /// first row of a batch is a 'T' row, so such a batch counts as a duplicate by clerk and
        /// subtype, not by transaction id and version.
        /// </summary>
        public static int CheckUniqueRecordType_Scalar(long entityId, DateTime pollDate, long clerkID, string recordSubType, DateTime businessDay, IDbTransaction transaction)
        {
            int ret = 0;
            string sql = @"SELECT COUNT(*) as Records
            FROM tbSalesMain
            WHERE EntityID=@EntityID
            AND PollDate=@PollDate
            AND ClerkID=@ClerkID
            AND RecordSubType=@RecordSubType
            AND BusinessDay=@BusinessDay
            AND RecordType='T'
";
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection();
                    conn.Open();
                }
                else
                {
                    conn = transaction.Connection;
                }
                IDbCommand command = DataHelper.CreateCommand(sql, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@EntityId", SqlDbType.BigInt, DataHelper.ParameterDbValue(entityId)));
                command.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(pollDate)));
                command.Parameters.Add(DataHelper.CreateParameter("@ClerkID", SqlDbType.BigInt, DataHelper.ParameterDbValue(clerkID)));
                // The subtype is bound with a length of 50 characters.
                command.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordSubType)));
                command.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                object scalar = command.ExecuteScalar();
                ret = scalar == DBNull.Value ? 0 : (int)scalar;
            }
            catch (Exception x)
            {
                // As in the version check, a swallowed exception leaves ret at 0, which counts as
                // no duplicate.
                if (DataHelper.HandleException(x))
                {
                    throw;
                }
            }
            finally
            {
                if (transaction == null)
                {
                    DataHelper.CloseConnection(conn);
                }
            }
            return ret;
        }

        /// <summary>
        /// Runs the record-type check on its own connection, outside any transaction.
        /// </summary>
        public static int CheckUniqueRecordType_Scalar(long entityId, DateTime pollDate, long clerkID, string recordSubType, DateTime businessDay)
        {
            return CheckUniqueRecordType_Scalar(entityId, pollDate, clerkID, recordSubType, businessDay, null);
        }

        /// <summary>
        /// Runs the INSERT and returns the row count from ExecuteNonQuery, passing the new identity
        /// back through salesMainID. If a failure is swallowed, salesMainID stays null. ret may
        /// already hold 1 when the failure comes after ExecuteNonQuery, for example while reading
        /// the identity.
        /// </summary>
        public static int InsertSalesMain(
            out long? salesMainID,
            string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, string syncToken, long? parentId, DateTime? businessDay, IDbTransaction transaction)
        {
            int ret = 0;
            // Assigned before anything can throw, because an out parameter must be set on every
            // return path, including the swallowed-exception path.
            salesMainID = null;
            // The text from DataHelper.GetIdentity is appended after the VALUES list so the new
            // row's identity can be read from @SalesMainID. The column list and the VALUES list
            // must stay in the same order.
            string sql = @"Insert into tbSalesMain (
    [RecordType],
    [TransactionID],
    [RecordSubType],
    [EntityID],
    [RegisterID],
    [PollDate],
    [PollCount],
    [PollAmount],
    [ClerkID],
    [ClerkName],
    [CustomerID],
    [Synced],
    [PLUCodeID],
    [PLUCode],
    [SequenceNo],
    [Flag],
    [ApplyTax],
    [ItemTax],
    [PriceLevel],
    [DateAdded],
    [SubTypeDescription],
    [POSTransactionID],
    [TransactionVersion],
    [SyncToken],
    [ParentId],
    [BusinessDay]
) Values (
    @RecordType,
    @TransactionID,
    @RecordSubType,
    @EntityID,
    @RegisterID,
    @PollDate,
    @PollCount,
    @PollAmount,
    @ClerkID,
    @ClerkName,
    @CustomerID,
    @Synced,
    @PLUCodeID,
    @PLUCode,
    @SequenceNo,
    @Flag,
    @ApplyTax,
    @ItemTax,
    @PriceLevel,
    @DateAdded,
    @SubTypeDescription,
    @POSTransactionID,
    @TransactionVersion,
    @SyncToken,
    @ParentId,
    @BusinessDay)
" + DataHelper.GetIdentity("@SalesMainID");
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection();
                    conn.Open();
                }
                else
                {
                    conn = transaction.Connection;
                }
                IDbCommand command = DataHelper.CreateCommand(sql, conn, CommandType.Text, transaction);
                // @SalesMainID starts from the still-null salesMainID. It is the only parameter
                // created with the extra true argument, and its value is read back after
                // execution.
                command.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID), true));
                command.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordType)));
                command.Parameters.Add(DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                command.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordSubType)));
                command.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                command.Parameters.Add(DataHelper.CreateParameter("@RegisterID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                // PollDate arrives as preformatted text and is bound as NVarChar(20), not as a
                // date type.
                command.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(pollDate)));
                command.Parameters.Add(DataHelper.CreateParameter("@PollCount", SqlDbType.Float, 8, DataHelper.ParameterDbValue(pollCount)));
                command.Parameters.Add(DataHelper.CreateParameter("@PollAmount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(pollAmount)));
                command.Parameters.Add(DataHelper.CreateParameter("@ClerkID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(clerkID)));
                command.Parameters.Add(DataHelper.CreateParameter("@ClerkName", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(clerkName)));
                command.Parameters.Add(DataHelper.CreateParameter("@CustomerID", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(customerID)));
                command.Parameters.Add(DataHelper.CreateParameter("@Synced", SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
                command.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pLUCodeID)));
                command.Parameters.Add(DataHelper.CreateParameter("@PLUCode", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(pLUCode)));
                command.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));
                command.Parameters.Add(DataHelper.CreateParameter("@Flag", SqlDbType.Int, 4, DataHelper.ParameterDbValue(flag)));
                command.Parameters.Add(DataHelper.CreateParameter("@ApplyTax", SqlDbType.Int, 4, DataHelper.ParameterDbValue(applyTax)));
                command.Parameters.Add(DataHelper.CreateParameter("@ItemTax", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemTax)));
                command.Parameters.Add(DataHelper.CreateParameter("@PriceLevel", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(priceLevel)));
                command.Parameters.Add(DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
                command.Parameters.Add(DataHelper.CreateParameter("@SubTypeDescription", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(subTypeDescription)));
                command.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionID)));
                command.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));
                command.Parameters.Add(DataHelper.CreateParameter("@SyncToken", SqlDbType.NVarChar, 36, DataHelper.ParameterDbValue(syncToken)));
                command.Parameters.Add(DataHelper.CreateParameter("@ParentId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));
                // SmallDateTime keeps the date and the time only to the minute.
                command.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.SmallDateTime, 4, DataHelper.ParameterDbValue(businessDay)));
                ret = command.ExecuteNonQuery();
                // Read only after ExecuteNonQuery, once the INSERT and the appended identity text
                // have run.
                salesMainID = DataHelper.GetIdentityValue<long>(command, "@SalesMainID");
                command.Dispose();
            }
            catch (Exception x)
            {
                // When HandleException returns false, the exception is swallowed and the caller
                // gets ret and salesMainID as they stood at the failure.
                if (DataHelper.HandleException(x))
                {
                    throw;
                }
            }
            finally
            {
                // Closes only a connection this method opened itself.
                if (transaction == null)
                {
                    DataHelper.CloseConnection(conn);
                }
            }
            return ret;
        }

        /// <summary>
        /// Each call opens and closes its own connection, so rows written through this overload are
        /// not grouped under one transaction.
        /// </summary>
        public static int InsertSalesMain(
            out long? salesMainID,
            string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, string syncToken, long? parentId, DateTime? businessDay)
        {
            return InsertSalesMain(out salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, syncToken, parentId, businessDay, null);
        }
    }
}
