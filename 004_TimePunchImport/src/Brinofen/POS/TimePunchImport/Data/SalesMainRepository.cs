/*
 * Writes time-punch rows into tbSalesMain and counts existing matches so callers can skip
 * duplicates. Insert sets the columns a time punch never uses to fixed zeros, empty strings or
 * nulls, formats the poll date as text, and delegates to InsertSalesMain, which runs a
 * parameterised INSERT and reads the new identity back. CheckUniqueRecordType_Scalar counts rows
 * with the same entity, poll date, clerk and subtype. Both methods take an optional transaction:
 * with one, they run on its connection and leave that connection open; without one, they open and
 * close their own.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;

namespace Brinofen.POS.TimePunchImport.Data
{
    public class SalesMainRepository
	{
        #region Insert

        /// <summary>
        /// Returns the new row's identity, or 0 when no identity came back, which is how callers
        /// detect a failed insert.
        /// </summary>
        public static long Insert(string recordType, string recordSubType, int entityId, System.DateTime pollDate, int clerkId, SqlTransaction transaction)
        {
			long? salesMainID;
			salesMainID = default(long?);
			string RecordType = recordType;
			long? TransactionID = 0;
			string RecordSubType = recordSubType;
			int? EntityID = entityId;
			int? RegisterID = 0;
			// This format yields 19 characters (year-month-day hour:minute:second), which fits the
			// NVarChar(20) @PollDate parameter in InsertSalesMain.
			string PollDate = pollDate.ToString("yyyy-MM-dd HH:mm:ss");
			double? PollCount = 0;
			long? PLU;
			decimal? PollAmount = 0;
			int? ClerkID = clerkId;
			string ClerkName = string.Empty;
			string CustomerID = null;
			int? Synced = 0;
			long? PLUCodeID = null;
			string PLUCode = string.Empty;
			int? SequenceNo = null;
			int? Flag = null;
			int? ApplyTax = 0;
			decimal? ItemTax = null;
			decimal? ItemDiscount = null;
			string PriceLevel = null;
			// Local clock time at the moment of the call, not the punch time.
			System.Nullable<System.DateTime> DateAdded = System.DateTime.Now;
			string SubTypeDescription = null;
			long? POSTransactionID = null;
			int? TransactionVersion = 0;
			string SyncToken = null;
			long? ParentId = null;
			System.Nullable<System.DateTime> BusinessDay = null;
            // Passing the caller's transaction keeps this insert inside its unit of work; with a
            // null transaction InsertSalesMain opens and closes its own connection.
            InsertSalesMain(out salesMainID, RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PLUCodeID, PLUCode, SequenceNo, Flag, ApplyTax, ItemTax, ItemDiscount, PriceLevel, DateAdded, SubTypeDescription, POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDay, transaction);
            PLU = salesMainID;
            // salesMainID stays null when InsertSalesMain swallowed an exception because
            // HandleException returned false. Returning 0 lets SalesMainService treat any value <=
            // 0 as failure and roll back.
            if (PLU.HasValue == false)
            {
                return 0;
            }
            else
            {
                return PLU.GetValueOrDefault();
            }
        }

        #endregion

        #region Check Records for Entity

        // This method checks the existing records for the unique combination RecordType, EntityId, PollDate, ClerkID and RecordSubType
        public static int CheckUniqueRecordType_Scalar(long entityId, System.DateTime pollDate, long clerkID, string recordSubType, IDbTransaction transaction)
        {
            // A result above 0 means a matching punch already exists. RecordType is fixed to 'T'
            // in the SQL rather than passed as a parameter.
            int existingRecords = 0;
            IDbConnection connection = null;

            try
            {
                // if transaction is null create a new connection else use transaction connection
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection();
                    connection.Open();
                }
                else
                {
                    // A connection borrowed from the transaction must stay open for the caller's
                    // later commands, which is why the finally block closes the connection only
                    // when transaction is null.
                    connection = transaction.Connection;
                }

                // Create the command
                const string sqlText = @"SELECT COUNT(*) as Records
            FROM tbSalesMain
            WHERE EntityID=@EntityID
            AND PollDate=@PollDate
            AND ClerkID=@ClerkID
            AND RecordSubType=@RecordSubType
            AND RecordType='T'
";

                IDbCommand cmd = DataHelper.CreateCommand(sqlText, connection, CommandType.Text, transaction);

                // Add parameters
                cmd.Parameters.Add(DataHelper.CreateParameter("@EntityId", SqlDbType.BigInt, DataHelper.ParameterDbValue(entityId)));

                cmd.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(pollDate)));

                cmd.Parameters.Add(DataHelper.CreateParameter("@ClerkID", SqlDbType.BigInt, DataHelper.ParameterDbValue(clerkID)));

                cmd.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordSubType)));

                // Execute
                object result = cmd.ExecuteScalar();

                // Check for NULL
                existingRecords = result == null || result == System.DBNull.Value ? 0 : (int)result;
            }
            catch (System.Exception ex)
            {
                // When HandleException returns false, the exception is not rethrown and the method
                // returns 0, the same value as "no matching rows".
                if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
                // close it if it was created in this function
                if (transaction == null) DataHelper.CloseConnection(connection);
            }

            // COUNT(*) comes back as an int and unboxes directly. This value is 0 when the result
            // was null or DBNull, or when an exception was swallowed.
            return existingRecords;
        }

        /// <summary>
        /// Runs the count on a connection opened and closed inside the call.
        /// </summary>
        public static int CheckUniqueRecordType_Scalar(long entityId, System.DateTime pollDate, long clerkID, string recordSubType)
        {
            return CheckUniqueRecordType_Scalar(entityId, pollDate, clerkID, recordSubType, null);
        }

        #endregion
		
		#region InsertSalesMain

		/// <summary>
		/// Inserts a record into the SalesMain table.
		/// </summary>
		public static int InsertSalesMain(out long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, decimal? itemDiscount, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, string syncToken, long? parentId, DateTime? businessDay, IDbTransaction transaction)
		{
			// Both outputs start as "nothing" (0 rows and a null id), so a swallowed exception
			// returns exactly that.
			int rowsAffected = 0;
			salesMainID = null;

			IDbConnection connection = null;

			try
			{
				// if transaction is null create a new connection else use transaction connection
				if (transaction == null)
				{
					connection = DataHelper.CreateDbConnection();
					connection.Open();
				}
				else
				{
					connection = transaction.Connection;
				}

				// Create the command
				string sqlText = @"Insert into tbSalesMain (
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
    [ItemDiscount],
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
    @ItemDiscount,
    @PriceLevel,
    @DateAdded,
    @SubTypeDescription,
    @POSTransactionID,
    @TransactionVersion,
    @SyncToken,
    @ParentId,
    @BusinessDay)
" + DataHelper.GetIdentity("@SalesMainID");

				// The SQL text is the INSERT followed by whatever DataHelper.GetIdentity emits for
				// @SalesMainID. The id parameter is added first, with an extra true argument, and
				// is read back by GetIdentityValue after execution.
				IDbCommand cmd = DataHelper.CreateCommand(sqlText, connection, CommandType.Text, transaction);

				// Add parameters
				cmd.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID), true));

				cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordType)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordSubType)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@RegisterID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(pollDate)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@PollCount", SqlDbType.Float, 8, DataHelper.ParameterDbValue(pollCount)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@PollAmount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(pollAmount)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@ClerkID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(clerkID)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@ClerkName", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(clerkName)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@CustomerID", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(customerID)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@Synced", SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pLUCodeID)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@PLUCode", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(pLUCode)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@Flag", SqlDbType.Int, 4, DataHelper.ParameterDbValue(flag)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@ApplyTax", SqlDbType.Int, 4, DataHelper.ParameterDbValue(applyTax)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@ItemTax", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemTax)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@ItemDiscount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemDiscount)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@PriceLevel", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(priceLevel)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@SubTypeDescription", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(subTypeDescription)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionID)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@SyncToken", SqlDbType.NVarChar, 36, DataHelper.ParameterDbValue(syncToken)));

				cmd.Parameters.Add(DataHelper.CreateParameter("@ParentId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));

				// SmallDateTime has a narrower range and only minute precision compared with
				// DateTime. Time-punch inserts pass null here.
				cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.SmallDateTime, 4, DataHelper.ParameterDbValue(businessDay)));

				// Execute
				rowsAffected = cmd.ExecuteNonQuery();

				//set the id
				salesMainID = DataHelper.GetIdentityValue<long>(cmd, "@SalesMainID");

				// Disposal comes after GetIdentityValue has used the command.
				cmd.Dispose();

			}
			catch (System.Exception ex)
			{
				// When HandleException returns false, the error is swallowed: rowsAffected stays 0
				// and salesMainID stays null.
				if (DataHelper.HandleException(ex)) throw;
			}

			finally
			{
				// close it if it was created in this function
				if (transaction == null) DataHelper.CloseConnection(connection);
			}

			// Returns the count that ExecuteNonQuery reported, or 0 after a swallowed exception.
			// Insert ignores this value and relies on the id instead.
			return rowsAffected;
		}

		/// <summary>
		/// Passes a null transaction, so the main overload opens and closes its own connection.
		/// </summary>
		public static int InsertSalesMain(out long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, decimal? itemDiscount, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, string syncToken, long? parentId, DateTime? businessDay)
		{
			return InsertSalesMain(out salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, itemDiscount, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, syncToken, parentId, businessDay, null);
		}

		#endregion
	}
}
