/*
 * Writes and counts rows of the tbSalesMain table through the shared DataHelper. Insert fills
 * defaults, turns the poll date into text and hands off to InsertSalesMain, which runs one
 * parameterised INSERT and reads back the new row's ID. The two check methods count matching rows,
 * so a caller can see whether a header version, or a record of a given type and amount, is already
 * stored. Each database call either joins the caller's transaction and its open connection, or
 * opens a connection of its own and closes it in finally. Errors go to DataHelper.HandleException,
 * which decides whether they are rethrown or swallowed.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;

namespace Brinofen.POS.SUS.Data
{
    /// <summary>
    /// Holds no state: all members are static, so each call gets its connection either from the
    /// transaction passed in or fresh from DataHelper.
    /// </summary>
    public class SalesMainRepository
    {
        /// <summary>
        /// Inserts Sales Main record based on the parameters specified below.
        /// </summary>
        /// <returns>SalesMainID, or 0 when none was created</returns>
        public static long Insert(string recordType,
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
                                    decimal itemDiscount,
                                    string priceLevel,
                                    string subTypeDescription,
                                    long posTransactionID,
                                    int transactionVersion,
                                    long? parentId,
                                    DateTime? businessDay,
                                    SqlTransaction transaction)
        {

            // Nullable because InsertSalesMain reports the new ID through a long? out parameter,
            // which stays null when the insert does not complete.
            long? id;
            // Null strings become "" so those columns get empty text rather than NULL. Synced is
            // always 0, SyncToken always null, and DateAdded is the local clock at this call.
            // PollDate is formatted as text with the current culture; with a three-letter month
            // the result has 4+1+3+1+2+1+8 = 20 characters, the size of @PollDate. A null
            // transaction makes the insert open its own connection.
            InsertSalesMain(out id, recordType, transactionID, recordSubType ?? "",
                 entityID, registerID, pollDate.ToString("yyyy-MMM-dd HH:mm:ss"),
                 pollCount, pollAmount, clerkID, clerkName ?? "", customerID ?? "", 0,
                 pluCodeID, pluCode ?? "", sequenceNo, flag, applyTax, itemTax, itemDiscount,
                 priceLevel ?? "", DateTime.Now, subTypeDescription ?? "",
                 posTransactionID, transactionVersion, null, parentId, businessDay, transaction);
            // The rows-affected count is discarded; the caller gets the identity, or 0 when none
            // came back, for example when HandleException swallowed an error.
            return id ?? 0;
        }

        /// <summary>
        /// Counts only header rows (RecordType 'H') that match all four values. A result above 0
        /// means this version of the transaction is already stored for that entity and business
        /// day. A swallowed error also yields 0.
        /// </summary>
        public static int CheckUniqueVersion_Scalar(long entityId, long transactionId, long transactionVersion, DateTime businessDay, IDbTransaction transaction)
        {
            var cnt = 0;
            IDbConnection connection = null;
            try
            {
                
                // Without a transaction the method owns its connection: it opens it here and
                // closes it in finally.
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection();
                    connection.Open();
                }
                else
                {
                    // The transaction's connection is already open and belongs to the caller, so
                    // this method must leave it open.
                    connection = transaction.Connection;
                }
                // BusinessDay is compared by equality, so any time part of businessDay must equal
                // the stored value for a row to count. The transaction is handed to the command
                // because SqlClient rejects a command on a connection with a pending local
                // transaction unless the command is enlisted in it.
                var cmd = DataHelper.CreateCommand(@"SELECT COUNT(*) as Records
            FROM tbSalesMain
            WHERE EntityID=@EntityID
            AND TransactionID=@TransactionID
          
            AND TransactionVersion=@TransactionVersion
            AND BusinessDay=@BusinessDay
            AND RecordType='H'
", connection, CommandType.Text, transaction);

                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@EntityId", SqlDbType.BigInt, DataHelper.ParameterDbValue(entityId)));

                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@TransactionId", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionId)));

                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@TransactionVersion", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionVersion)));

                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                
                // ExecuteScalar returns the first column of the first row, here the single
                // COUNT(*) value.
                var result = cmd.ExecuteScalar();
                // COUNT(*) yields a SQL int, which arrives as a boxed Int32, so the unboxing cast
                // to int works; casting straight to long would throw. The null and DBNull guard
                // maps an empty result to 0.
                cnt = (result == null || result == DBNull.Value) ? 0 : (int)result;                
            }
            catch (Exception ex)
            {
                // A bare throw rethrows the original exception with its stack trace. If
                // HandleException returns false the error is swallowed and cnt is returned as it
                // stood, 0 when the failure came before the read.
                if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
                
                // Closes only the connection opened above; the test mirrors the open branch, so a
                // caller's connection is never closed here.
                if (transaction == null) DataHelper.CloseConnection(connection);
            }
            return cnt;
        }

        /// <summary>
        /// Passes a null transaction, so the count runs on a fresh connection outside any
        /// transaction the caller holds.
        /// </summary>
        public static int CheckUniqueVersion_Scalar(long entityId, long transactionId, long transactionVersion, DateTime businessDay)
        {
            return CheckUniqueVersion_Scalar(entityId, transactionId, transactionVersion, businessDay, null);            
        }

        /// <summary>
        /// Counts rows of the given record type with the same amount in one transaction of one
        /// entity, whatever their version or business day. Unlike the version check, the record
        /// type is a parameter rather than fixed to 'H'.
        /// </summary>
        public static int CheckUniqueRecordType_Scalar(long entityId, long transactionID, string recordType, decimal pollAmount, IDbTransaction transaction)
        {
            var cnt = 0;
            IDbConnection connection = null;
            try
            {
                // Same ownership rule as the version check: a connection opened here is closed in
                // finally, and a borrowed one is left open.
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection();
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // Only four conditions apply here; TransactionVersion and BusinessDay are ignored,
                // so rows from any version or day count.
                var cmd = DataHelper.CreateCommand(@"SELECT COUNT(*) as Records
            FROM tbSalesMain
            WHERE EntityID=@EntityID
            AND TransactionID=@TransactionID            
            AND RecordType=@RecordType   
            AND PollAmount=@PollAmount
", connection, CommandType.Text, transaction);

                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@EntityId", SqlDbType.BigInt, DataHelper.ParameterDbValue(entityId)));

                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));                

                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, DataHelper.ParameterDbValue(recordType)));      

                // The amount is sent as Money and compared for equality, so only rows holding the
                // same stored amount are counted.
                cmd.Parameters.Add(
			        DataHelper.CreateParameter("@PollAmount", SqlDbType.Money, DataHelper.ParameterDbValue(pollAmount)));


                var result = cmd.ExecuteScalar();
                // The same Int32 unboxing as the version check; an empty result counts as 0.
                cnt = (result == null || result == DBNull.Value) ? 0 : (int)result;
            }
            catch (Exception ex)
            {
                // A swallowed error returns 0, the same value as "no matching rows".
                if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
                // Closes the connection only if this method opened it.
                if(transaction==null)
                DataHelper.CloseConnection(connection);
            }
            return cnt;
        }
        /// <summary>
        /// Passes a null transaction, so the count uses its own connection.
        /// </summary>
        public static int CheckUniqueRecordType_Scalar(long entityId, long transactionID, string recordType, decimal pollAmount)
        {
            return CheckUniqueRecordType_Scalar(entityId, transactionID, recordType, pollAmount, null);
        }


        /// <summary>
        /// Inserts Sales Main into tbSalesMain table.
        /// </summary>
        /// <param name="salesMainID">The sales main's ID.</param>   
        /// <param name="recordType">The sales main's record type.</param>
        /// <param name="transactionID">The sales main's transaction ID.</param>
        /// <param name="recordSubType">The sales main's record sub type.</param>
        /// <param name="entityID">The sales main's entity ID.</param>
        /// <param name="registerID">The sales main's register ID.</param>
        /// <param name="pollDate">The sales main's poll date.</param>
        /// <param name="pollCount">The sales main's poll count .</param>
        /// <param name="pollAmount">The sales main's poll amount.</param>
        /// <param name="clerkID">The sales main's clerk ID.</param>
        /// <param name="clerkName">The sales main's clerk name.</param>
        /// <param name="customerID">The sales main's customer ID.</param>
        /// <param name="synced">The sales main's synced flow flag.</param>
        /// <param name="pLUCodeID">The sales main's plu code ID.</param>
        /// <param name="pLUCode">The sales main's plu code.</param>
        /// <param name="sequenceNo">The sales main's sequence no.</param>
        /// <param name="flag">The sales main's flag.</param>
        /// <param name="applyTax">The sales main's applyTax.</param>
        /// <param name="itemTax">The sales main's item tax.</param>
        /// <param name="itemDiscount">The sales main's item discount.</param>
        /// <param name="priceLevel">The sales main's price level.</param>
        /// <param name="dateAdded">The sales main's date added.</param>
        /// <param name="subTypeDescription">The sales main's sub type description.</param>
        /// <param name="pOSTransactionID">The sales main's POS transaction ID.</param>
        /// <param name="transactionVersion">The sales main's transaction version.</param>
        /// <param name="syncToken">The sales main's sync token.</param>
        /// <param name="parentId">The sales main's parent ID.</param>
        /// <param name="businessDay">The sales main's business day.</param>
        /// <param name="transaction">DB transaction object.</param>        
        /// <returns>Number of rows affected</returns>
        public static int InsertSalesMain(
            out long? salesMainID,
	        string recordType,
            long? transactionID,
	        string recordSubType,
            int? entityID,
            int? registerID,
	        string pollDate,
            double? pollCount,
            decimal? pollAmount,
            int? clerkID,
	        string clerkName,
	        string customerID,
            int? synced,
            long? pLUCodeID,
	        string pLUCode,
            int? sequenceNo,
            int? flag,
            int? applyTax,
            decimal? itemTax,
            decimal? itemDiscount,
	        string priceLevel,
            DateTime? dateAdded,
	        string subTypeDescription,
            long? pOSTransactionID,
            int? transactionVersion,
	        string syncToken,
            long? parentId,
            DateTime? businessDay,
            IDbTransaction transaction)   
        {
            // Stays 0 when the insert fails and HandleException swallows the error.
            var res = 0;
            // An out parameter must be assigned on every path; setting it to null first means it
            // reads null whenever the insert does not complete.
            salesMainID = null;               
            IDbConnection connection = null;
            try
            {
                // A null transaction means the insert runs on a connection of its own and is not
                // part of any caller transaction.
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection();
                    connection.Open();
                }
                else
                {
                    // With a transaction, the insert commits or rolls back with the caller's other
                    // work on that connection.
                    connection = transaction.Connection;
                    
                }
                
                
                        // The column list and the VALUES list follow the same order, with one
                        // parameter per column. A new column must go into both lists and get a
                        // matching parameter below. DataHelper.GetIdentity appends the SQL that
                        // fills @SalesMainID.
                        var cmd = DataHelper.CreateCommand(
                        "Insert into tbSalesMain (" +
                        "\r\n    [RecordType]" +
                        ",\r\n    [TransactionID]" +
                        ",\r\n    [RecordSubType]" +
                        ",\r\n    [EntityID]" +
                        ",\r\n    [RegisterID]" +
                        ",\r\n    [PollDate]" +
                        ",\r\n    [PollCount]" +
                        ",\r\n    [PollAmount]" +
                        ",\r\n    [ClerkID]" +
                        ",\r\n    [ClerkName]" +
                        ",\r\n    [CustomerID]" +
                        ",\r\n    [Synced]" +
                        ",\r\n    [PLUCodeID]" +
                        ",\r\n    [PLUCode]" +
                        ",\r\n    [SequenceNo]" +
                        ",\r\n    [Flag]" +
                        ",\r\n    [ApplyTax]" +
                        ",\r\n    [ItemTax]" +
                        ",\r\n    [ItemDiscount]" +
                        ",\r\n    [PriceLevel]" +
                        ",\r\n    [DateAdded]" +
                        ",\r\n    [SubTypeDescription]" +
                        ",\r\n    [POSTransactionID]" +
                        ",\r\n    [TransactionVersion]" +
                        ",\r\n    [SyncToken]" +
                        ",\r\n    [ParentId]" +
                        ",\r\n    [BusinessDay]" +
                        "\r\n) Values (" +
                        "\r\n    @RecordType" +
                        ",\r\n    @TransactionID" +
                        ",\r\n    @RecordSubType" +
                        ",\r\n    @EntityID" +
                        ",\r\n    @RegisterID" +
                        ",\r\n    @PollDate" +
                        ",\r\n    @PollCount" +
                        ",\r\n    @PollAmount" +
                        ",\r\n    @ClerkID" +
                        ",\r\n    @ClerkName" +
                        ",\r\n    @CustomerID" +
                        ",\r\n    @Synced" +
                        ",\r\n    @PLUCodeID" +
                        ",\r\n    @PLUCode" +
                        ",\r\n    @SequenceNo" +
                        ",\r\n    @Flag" +
                        ",\r\n    @ApplyTax" +
                        ",\r\n    @ItemTax" +
                        ",\r\n    @ItemDiscount" +
                        ",\r\n    @PriceLevel" +
                        ",\r\n    @DateAdded" +
                        ",\r\n    @SubTypeDescription" +
                        ",\r\n    @POSTransactionID" +
                        ",\r\n    @TransactionVersion" +
                        ",\r\n    @SyncToken" +
                        ",\r\n    @ParentId" +
                        ",\r\n    @BusinessDay)" +
                        "\r\n" + DataHelper.GetIdentity("@SalesMainID"), 
                        connection, CommandType.Text, transaction);
                        						// This is the only parameter created with the extra
                        						// true argument. It starts from salesMainID, which
                        						// is null here, and its value is read back after
                        						// execution as the new ID.
                        						cmd.Parameters.Add(
							DataHelper.CreateParameter("@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID), true));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordType)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@RecordSubType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordSubType)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@EntityID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@RegisterID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
						
						// Insert supplies the formatted date text, whose length with a
						// three-letter month equals this size of 20.
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@PollDate", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(pollDate)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@PollCount", SqlDbType.Float, 8, DataHelper.ParameterDbValue(pollCount)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@PollAmount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(pollAmount)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@ClerkID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(clerkID)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@ClerkName", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(clerkName)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@CustomerID", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(customerID)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@Synced", SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@PLUCodeID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pLUCodeID)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@PLUCode", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(pLUCode)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@SequenceNo", SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@Flag", SqlDbType.Int, 4, DataHelper.ParameterDbValue(flag)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@ApplyTax", SqlDbType.Int, 4, DataHelper.ParameterDbValue(applyTax)));
						
						// ItemTax may be null. Insert passes it through unchanged, so the column
						// can receive NULL.
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@ItemTax", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemTax)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@ItemDiscount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemDiscount)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@PriceLevel", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(priceLevel)));
						
						// Insert supplies DateTime.Now, the clock of the machine running this code
						// rather than the database's.
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@SubTypeDescription", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(subTypeDescription)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@POSTransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionID)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@TransactionVersion", SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));
						
						// Insert always passes null here.
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@SyncToken", SqlDbType.NVarChar, 36, DataHelper.ParameterDbValue(syncToken)));
						
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@ParentId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));
						
						// SmallDateTime keeps minutes only, so SQL Server rounds any seconds in
						// businessDay to the nearest minute when it stores the value.
						cmd.Parameters.Add(
							DataHelper.CreateParameter("@BusinessDay", SqlDbType.SmallDateTime, 4, DataHelper.ParameterDbValue(businessDay)));
                // res is the rows-affected count that ExecuteNonQuery reports for the whole batch.
                res = cmd.ExecuteNonQuery();
                // The ID is read only after ExecuteNonQuery, because the batch sets @SalesMainID
                // while it runs. The command is disposed on this path only.
                salesMainID = DataHelper.GetIdentityValue<long>(cmd, "@SalesMainID"); cmd.Dispose();
            }
            catch (Exception ex)
            {
                // If HandleException returns true the original exception is rethrown. Otherwise
                // res stays 0 and salesMainID stays null.
                if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
                // Closes only a connection opened by this method, never the one belonging to the
                // caller's transaction.
                if (transaction == null) DataHelper.CloseConnection(connection);
            }
            // Callers that need the new row use the salesMainID out value; Insert does so and
            // ignores this count.
            return res;            
        }
		
		/// <summary>
        /// Inserts Sales Main into tbSalesMain table.
        /// </summary>
        /// <param name="salesMainID">The sales main's ID.</param>   
        /// <param name="recordType">The sales main's record type.</param>
        /// <param name="transactionID">The sales main's transaction ID.</param>
        /// <param name="recordSubType">The sales main's record sub type.</param>
        /// <param name="entityID">The sales main's entity ID.</param>
        /// <param name="registerID">The sales main's register ID.</param>
        /// <param name="pollDate">The sales main's poll date.</param>
        /// <param name="pollCount">The sales main's poll count .</param>
        /// <param name="pollAmount">The sales main's poll amount.</param>
        /// <param name="clerkID">The sales main's clerk ID.</param>
        /// <param name="clerkName">The sales main's clerk name.</param>
        /// <param name="customerID">The sales main's customer ID.</param>
        /// <param name="synced">The sales main's synced flow flag.</param>
        /// <param name="pLUCodeID">The sales main's plu code ID.</param>
        /// <param name="pLUCode">The sales main's plu code.</param>
        /// <param name="sequenceNo">The sales main's sequence no.</param>
        /// <param name="flag">The sales main's flag.</param>
        /// <param name="applyTax">The sales main's applyTax.</param>
        /// <param name="itemTax">The sales main's item tax.</param>
        /// <param name="itemDiscount">The sales main's item discount.</param>
        /// <param name="priceLevel">The sales main's price level.</param>
        /// <param name="dateAdded">The sales main's date added.</param>
        /// <param name="subTypeDescription">The sales main's sub type description.</param>
        /// <param name="pOSTransactionID">The sales main's POS transaction ID.</param>
        /// <param name="transactionVersion">The sales main's transaction version.</param>
        /// <param name="syncToken">The sales main's sync token.</param>
        /// <param name="parentId">The sales main's parent ID.</param>
        /// <param name="businessDay">The sales main's business day.</param>
        /// <returns>Number of rows affected</returns>
        public static int InsertSalesMain(
            out long? salesMainID,
	        string recordType,
            long? transactionID,
	        string recordSubType,
            int? entityID,
            int? registerID,
	        string pollDate,
            double? pollCount,
            decimal? pollAmount,
            int? clerkID,
	        string clerkName,
	        string customerID,
            int? synced,
            long? pLUCodeID,
	        string pLUCode,
            int? sequenceNo,
            int? flag,
            int? applyTax,
            decimal? itemTax,
            decimal? itemDiscount,
	        string priceLevel,
            DateTime? dateAdded,
	        string subTypeDescription,
            long? pOSTransactionID,
            int? transactionVersion,
	        string syncToken,
            long? parentId,
            DateTime? businessDay)
        {
			// Forwards every argument unchanged and adds a null transaction, so the insert opens
			// and closes its own connection.
			return InsertSalesMain(out salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, itemDiscount, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, syncToken, parentId, businessDay, null);
        }
		
        
    }
}
