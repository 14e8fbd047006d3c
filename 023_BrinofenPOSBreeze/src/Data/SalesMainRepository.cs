/*
 * Writes sales transactions to tbSalesMain and checks whether a transaction is already stored
 * there. InsertSaleTransaction opens a database transaction and inserts the header and then each
 * record through the static InsertSale. It commits only when every insert reports an affected row;
 * any zero result or exception rolls the whole set back. CheckTransactionExist counts matching
 * rows through CheckSaleExists, first by PollDate and then by PollDateHistory when that is set.
 * Both paths send PollDate as text formatted yyyy-MM-dd HH:mm:ss, so a row is found again only
 * when the check formats the date exactly as the insert did.
 */
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;
using RENVATEC.Utilities;
using System;
using System.Data;
using static RENVATEC.Utilities.MxLogger;

namespace Brinofen.POS.Breeze.Data
{
    /// <summary>
    /// Has no fields; the transaction used by InsertSaleTransaction lives only within that call.
    /// </summary>
    public class SalesMainRepository : ISalesMainRepository
    {
        #region ISalesMainRepository Methods

        /// <summary>
        /// Returns true only when the header and all records were inserted and committed. A zero
        /// row count, an early return or a caught exception leads the finally block to roll back,
        /// so the header is never kept without its records. An empty recordList commits the header
        /// alone. A null header or recordList throws inside the try and ends in rollback and false.
        /// </summary>
        public bool InsertSaleTransaction(SalesMainRecord header, SalesMainRecordList recordList)
        {
            // Starts false. Every failure path sets it to true before leaving the try block, and
            // the finally block reads it to choose rollback or commit.
            bool rollBack = !true;
            // Created before the try, so a failure to begin the transaction propagates to the
            // caller with nothing to roll back or commit.
            var transaction = DataHelper.BeginTransaction();
            try
            {
                //Insert Transaction
                if (SalesMainRepository.InsertSale(header.RecordType,
                                                   header.TransactionID,
                                                   header.RecordSubType,
                                                   header.EntityID,
                                                   header.RegisterID,
                                                   header.PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                                                   header.PollCount,
                                                   header.PollAmount,
                                                   header.ClerkID,
                                                   header.ClerkName,
                                                   header.CustomerID,
                                                   header.Synced,
                                                   header.PLUCodeID,
                                                   header.PLUCode,
                                                   header.SequenceNo,
                                                   header.Flag,
                                                   header.ApplyTax,
                                                   header.ItemTax,
                                                   header.PriceLevel,
                                                   header.DateAdded,
                                                   header.SubTypeDescription,
                                                   header.POSTransactionID,
                                                   transaction) == 0)
                {
                    // InsertSale returns the affected row count, or 0 when it swallowed an error,
                    // so 0 marks a failed header insert. This return still runs the finally block,
                    // which rolls back.
                    rollBack = true;
                    return false;
                }

                //Insert records
                foreach (SalesMainRecord record in recordList)
                {
                    // Each record is inserted on the same transaction as the header. The first one
                    // that returns 0 ends the method and rolls back the header and any records
                    // already inserted.
                    if (SalesMainRepository.InsertSale(record.RecordType,
                                                       record.TransactionID,
                                                       record.RecordSubType,
                                                       record.EntityID,
                                                       record.RegisterID,
                                                       record.PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                                                       record.PollCount,
                                                       record.PollAmount,
                                                       record.ClerkID,
                                                       record.ClerkName,
                                                       record.CustomerID,
                                                       record.Synced,
                                                       record.PLUCodeID,
                                                       record.PLUCode,
                                                       record.SequenceNo,
                                                       record.Flag,
                                                       record.ApplyTax,
                                                       record.ItemTax,
                                                       record.PriceLevel,
                                                       record.DateAdded,
                                                       record.SubTypeDescription,
                                                       record.POSTransactionID,
                                                       transaction) == 0)
                    {
                        rollBack = true;
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions that InsertSale rethrows, or that come from reading a null header or
                // record, end up here. They are logged and turned into a false result instead of
                // propagating.
                MxLogger.LogError(LogCategory.DataSync, "Exception: Inserting record to tbSalesMain. Exception: {0}", ex.ToString());
                rollBack = true;
            }
            finally
            {
                // Runs on each exit from the try, including the early returns, so every
                // transaction begun above is either rolled back or committed.
                if (rollBack)
                {
                    DataHelper.RollbackTransaction(transaction);
                }
                else
                {
                    DataHelper.CommitTransaction(transaction);
                }
            }
            // Reached after a completed loop or a caught exception; the early returns inside the
            // try already return false.
            return !rollBack;
        }

        /// <summary>
        /// Returns true when a tbSalesMain row matches the record's type, IDs, clerk and either
        /// PollDate or PollDateHistory. The dates are formatted with the same pattern
        /// InsertSaleTransaction uses, since PollDate is compared as text. Each query runs on its
        /// own connection outside any transaction.
        /// </summary>
        public bool CheckTransactionExist(SalesMainRecord salesMainRecord)
        {
            // Check that record doesn't exist with existing Poll Date or history Poll Date
            if (0 < SalesMainRepository.CheckSaleExists(salesMainRecord.RecordType, salesMainRecord.TransactionID,
                salesMainRecord.EntityID, salesMainRecord.RegisterID, salesMainRecord.PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                salesMainRecord.ClerkID, salesMainRecord.POSTransactionID))
            {
                return true;
            }

            // When PollDateHistory is null, && skips the second query and the result is false.
            return salesMainRecord.PollDateHistory.HasValue &&
                0 < SalesMainRepository.CheckSaleExists(salesMainRecord.RecordType, salesMainRecord.TransactionID,
                salesMainRecord.EntityID, salesMainRecord.RegisterID, salesMainRecord.PollDateHistory.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                salesMainRecord.ClerkID, salesMainRecord.POSTransactionID);
        }

        #endregion

        #region static methods

        /// <summary>
        /// Inserts one tbSalesMain row and returns the affected row count, 1 on success. With a
        /// transaction the insert joins it on its connection and nothing is closed here; without
        /// one, a connection is opened and closed in finally. When HandleException returns false
        /// the error is swallowed and 0 is returned, which is how InsertSaleTransaction detects
        /// failure.
        /// </summary>
        public static int InsertSale(string recordType, long transactionID, string recordSubType, long entityID, long registerID, string pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID, int synced, long pLUCodeID, string pLUCode, int sequenceNo, int flag, int applyTax, decimal itemTax, string priceLevel, DateTime dateAdded, string subTypeDescription, long pOSTransactionID, IDbTransaction transaction)
        {
            int result = 0;
            IDbConnection connection = null;
            try
            {
                // Create/Open connection if no transaction is specified
                if (transaction == null)
                {
                    // No connection string is passed here, unlike the Breeze reader repositories,
                    // which pass BreezeConfiguration.BreezeConnectionString.
                    connection = DataHelper.CreateDbConnection();
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // Build Command
                IDbCommand command = DataHelper.CreateCommand("INSERT INTO [dbo].[tbSalesMain]" +
                        "      ([RecordType]" +
                        "      ,[TransactionID]" +
                        "      ,[RecordSubType]" +
                        "      ,[EntityID]" +
                        "      ,[RegisterID]" +
                        "      ,[PollDate]" +
                        "      ,[PollCount]" +
                        "      ,[PollAmount]" +
                        "      ,[ClerkID]" +
                        "      ,[ClerkName]" +
                        "      ,[CustomerID]" +
                        "      ,[Synced]" +
                        "      ,[PLUCodeID]" +
                        "      ,[PLUCode]" +
                        "      ,[SequenceNo]" +
                        "      ,[Flag]" +
                        "      ,[ApplyTax]" +
                        "      ,[ItemTax]" +
                        "      ,[PriceLevel]" +
                        "      ,[DateAdded]" +
                        "      ,[SubTypeDescription]" +
                        "      ,[POSTransactionID])" +
                        "      VALUES" +
                        "      (@RecordType" +
                        "      ,@TransactionID" +
                        "      ,@RecordSubType" +
                        "      ,@EntityID" +
                        "      ,@RegisterID" +
                        "      ,@PollDate" +
                        "      ,@PollCount" +
                        "      ,@PollAmount" +
                        "      ,@ClerkID" +
                        "      ,@ClerkName" +
                        "      ,@CustomerID" +
                        "      ,@Synced" +
                        "      ,@PLUCodeID" +
                        "      ,@PLUCode" +
                        "      ,@SequenceNo" +
                        "      ,@Flag" +
                        "      ,@ApplyTax" +
                        "      ,@ItemTax" +
                        "      ,@PriceLevel" +
                        "      ,@DateAdded" +
                        "      ,@SubTypeDescription" +
                        "      ,@POSTransactionID)",
                    connection,
                    CommandType.Text,
                    transaction);

                // Add arguments
                command.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordType)));
                command.Parameters.Add(DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));
                command.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));
                command.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.BigInt, DataHelper.ParameterDbValue(entityID)));
                command.Parameters.Add(DataHelper.CreateParameter("@RegisterID", SqlDbType.BigInt, DataHelper.ParameterDbValue(registerID)));
                // PollDate is bound as NVarChar(100) text, not DateTime, so the stored value is
                // exactly the string the caller formatted.
                command.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(pollDate)));
                command.Parameters.Add(DataHelper.CreateParameter("@PollCount", SqlDbType.Float, DataHelper.ParameterDbValue(pollCount)));
                command.Parameters.Add(DataHelper.CreateParameter("@PollAmount", SqlDbType.Money, DataHelper.ParameterDbValue(pollAmount)));
                command.Parameters.Add(DataHelper.CreateParameter("@ClerkID", SqlDbType.Int, DataHelper.ParameterDbValue(clerkID)));
                command.Parameters.Add(DataHelper.CreateParameter("@ClerkName", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(clerkName)));
                command.Parameters.Add(DataHelper.CreateParameter("@CustomerID", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(customerID)));
                command.Parameters.Add(DataHelper.CreateParameter("@Synced", SqlDbType.Int, DataHelper.ParameterDbValue(synced)));
                command.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", SqlDbType.BigInt, DataHelper.ParameterDbValue(pLUCodeID)));
                command.Parameters.Add(DataHelper.CreateParameter("@PLUCode", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(pLUCode)));
                command.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", SqlDbType.Int, DataHelper.ParameterDbValue(sequenceNo)));
                command.Parameters.Add(DataHelper.CreateParameter("@Flag", SqlDbType.Int, DataHelper.ParameterDbValue(flag)));
                command.Parameters.Add(DataHelper.CreateParameter("@ApplyTax", SqlDbType.Int, DataHelper.ParameterDbValue(applyTax)));
                command.Parameters.Add(DataHelper.CreateParameter("@ItemTax", SqlDbType.Money, DataHelper.ParameterDbValue(itemTax)));
                command.Parameters.Add(DataHelper.CreateParameter("@PriceLevel", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(priceLevel)));
                command.Parameters.Add(DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, DataHelper.ParameterDbValue(dateAdded)));
                command.Parameters.Add(DataHelper.CreateParameter("@SubTypeDescription", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(subTypeDescription)));
                command.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", SqlDbType.BigInt, DataHelper.ParameterDbValue(pOSTransactionID)));

                // Execute and get results
                result = command.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                // When HandleException returns true the original exception is rethrown with its
                // stack; otherwise result stays 0.
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            finally
            {
                // Close connection if not from transaction
                if (transaction == null)
                {
                    // Only a connection opened by this method is closed; a transaction's
                    // connection must stay open for the later inserts and the commit.
                    DataHelper.CloseConnection(connection);
                }
            }
            return result;
        }

        /// <summary>
        /// Runs the insert on its own connection with no transaction, so the single row stands on
        /// its own.
        /// </summary>
        public static int InsertSale(string recordType, long transactionID, string recordSubType, long entityID, long registerID, string pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID, int synced, long pLUCodeID, string pLUCode, int sequenceNo, int flag, int applyTax, decimal itemTax, string priceLevel, DateTime dateAdded, string subTypeDescription, long pOSTransactionID)
        {
            return SalesMainRepository.InsertSale(recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, null);
        }

        /// <summary>
        /// Counts tbSalesMain rows matching all seven columns; CheckTransactionExist treats any
        /// count above 0 as existing. Connection handling matches InsertSale, and a swallowed error
        /// gives 0, which reads the same as "not found".
        /// </summary>
        public static int CheckSaleExists(
            string recordType,
            long transactionID,
            long entityID,
            long registerID,
            string pollDate,
            int clerkID,
            long pOSTransactionID,
            IDbTransaction transaction)
        {
            int result = 0;
            IDbConnection connection = null;
            try
            {
                // Create/Open connection if no transaction is specified
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection();
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // Build Command
                IDbCommand command = DataHelper.CreateCommand("select count(*) from [tbSalesMain] " +
                    "where RecordType = @RecordType " +
                    "and TransactionID = @TransactionID " +
                    "and EntityID = @EntityID " +
                    "and RegisterID = @RegisterID " +
                    "and PollDate = @PollDate " +
                    "and ClerkID = @ClerkID " +
                    "and POSTransactionID = @POSTransactionID",
                    connection,
                    CommandType.Text,
                    transaction);

                // Add arguments
                command.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, DataHelper.ParameterDbValue(recordType)));
                command.Parameters.Add(DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));
                command.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.BigInt, DataHelper.ParameterDbValue(entityID)));
                command.Parameters.Add(DataHelper.CreateParameter("@RegisterID", SqlDbType.BigInt, DataHelper.ParameterDbValue(registerID)));
                // PollDate is compared as text, so the value must be formatted exactly as when it
                // was inserted; 2 pm must appear as 14 under the HH pattern on both sides.
                command.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.NVarChar, DataHelper.ParameterDbValue(pollDate)));
                command.Parameters.Add(DataHelper.CreateParameter("@ClerkID", SqlDbType.Int, DataHelper.ParameterDbValue(clerkID)));
                command.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", SqlDbType.BigInt, DataHelper.ParameterDbValue(pOSTransactionID)));

                // Execute and get quantity
                object objResult = command.ExecuteScalar();

                // count(*) yields an int, which the cast unboxes; DBNull maps to 0.
                result = (objResult == DBNull.Value) ? 0 : (int)objResult;
            }
            catch (Exception ex)
            {
                // As in InsertSale, a swallowed error leaves result at 0, so a failed check looks
                // like a missing row.
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            finally
            {
                // Close connection if not from transaction
                if (transaction == null)
                {
                    // Closes only a connection this method opened itself.
                    DataHelper.CloseConnection(connection);
                }
            }
            return result;
        }

        /// <summary>
        /// Runs the count on its own connection; CheckTransactionExist uses this overload.
        /// </summary>
        public static int CheckSaleExists(
            string recordType,
            long transactionID,
            long entityID,
            long registerID,
            string pollDate,
            int clerkID,
            long pOSTransactionID)
        {
            return SalesMainRepository.CheckSaleExists(recordType, transactionID, entityID, registerID, pollDate, clerkID, pOSTransactionID, null);
        }

        #endregion
    }
}
