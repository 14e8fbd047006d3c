/*
 * Reads and writes rows of the tbSalesMain table through static methods that each build one
 * parameterized SQL command with DataHelper. Every operation has two overloads, and the shorter
 * one passes a null IDbTransaction to the longer one. When the transaction is null, the method
 * opens its own connection and makes sure it gets closed: writes close it in a finally block, and
 * readers are run with CommandBehavior.CloseConnection so the connection closes when the reader
 * does. When a transaction is given, its connection is reused and left open for the caller to
 * commit or roll back. Failures go to DataHelper.HandleException and are rethrown only when it
 * returns true; otherwise the method quietly returns null or 0.
 */
using System;
using System.Data;
using Brinofen.Common.Data;

using Brinofen.Data.LiveLink.Interfaces;

namespace Brinofen.Data.LiveLink
{
    /// <summary>
    /// Stateless holder of static methods with no fields, so calls share nothing but what they pass
    /// in, such as a common transaction.
    /// </summary>
    public class SalesMainRepository
    {


        //Select
		public static IDataReader GetRecordByTransaction_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, IDbTransaction transaction)
		{

			// Finds the header row (RecordType 'H') for one entity, business day, register and
			// transaction ID. The connection variable is declared outside the try so that the
			// catch block can close it.
			IDbConnection conn = null;
            try
            {
                // With no transaction the method opens a fresh connection of its own. With a
                // transaction it borrows transaction.Connection, which must already be open, and
                // it must not close that connection here.
                if (transaction == null) 
                {
                    conn = DataHelper.CreateDbConnection(); 
                    conn.Open();
                }
                else 
                    conn = transaction.Connection;

            

                // The nolock hint reads without taking shared locks, so uncommitted rows can show
                // up. Top 1 has no ORDER BY, so if several header rows share the key, the query
                // does not define which one comes back.
                IDbCommand comm = DataHelper.CreateCommand(
                @"Select Top 1 * from tbSalesMain with (nolock)
            Where EntityID = @EntityID
            And BusinessDay = @BusinessDay
            And RegisterID = @RegisterID
            And TransactionID = @TransactionID
            And RecordType = 'H'
", conn, CommandType.Text, transaction);

                comm.Parameters.Add(DataHelper.CreateParameter( "@EntityID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@BusinessDay", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@RegisterID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                // TransactionID is a long, so it is bound as an 8-byte BigInt. The other key parts
                // use Int (4 bytes) and DateTime (8 bytes).
                comm.Parameters.Add(DataHelper.CreateParameter( "@TransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));

                // The method returns before the caller reads any rows, so it can't close its own
                // connection. CloseConnection hands that job to the reader. With a transaction,
                // Default keeps the shared connection open for the caller's later commands.
                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
            

				// The caller owns the returned reader and should close or dispose it. When no
				// transaction was passed, that is what releases the connection opened above.
				return new MxDataReader(comm.ExecuteReader(commandBehavior));
            }
            catch(Exception exception)
            {
                // If the failure happens before a reader is returned, nothing else would close the
                // connection this method opened, so it is closed here. A borrowed transaction
                // connection is left alone.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                //rethrow exception, if not handled
                if(DataHelper.HandleException(exception))
                    throw;
            }
			// Reached only when HandleException returns false and swallows the error, so callers
			// must be ready for a null reader.
			return null;
		}
		public static IDataReader GetRecordByTransaction_Reader(int entityID, DateTime businessDay, int registerID, long transactionID)
		{
			// Runs the lookup on its own connection, which stays open until the returned reader is
			// closed.
			return GetRecordByTransaction_Reader(entityID, businessDay, registerID, transactionID, null);
		}



		public static IDataReader GetCurrentCashierInformation_Reader(string subTypeDescription, IDbTransaction transaction)
		{

			// Returns the header rows of the latest business day in the table, each flagged by
			// whether it is a cashier-close event that matches the given description.
			IDbConnection conn = null;
            try
            {
                if (transaction == null) 
                {
                    conn = DataHelper.CreateDbConnection(); 
                    conn.Open();
                }
                else 
                    conn = transaction.Connection;

            

                // @maxDay is the MAX over rows of every RecordType, while the result keeps only
                // 'H' rows. Suppose day D has header rows and a later day D+1 has only non-header
                // rows: @maxDay is D+1 and the result is empty. On an empty table @maxDay is null,
                // and the "is not null" test returns no rows. IsCashierClose is 1 only when both
                // tests hold. A row with RecordSubType 'OperatorEvent' and some other description
                // gets 0. Unlike the transaction lookup, this query has no nolock hint.
                IDbCommand comm = DataHelper.CreateCommand(
                @"declare @maxDay as datetime
          select @maxDay=MAX(businessDay) from tbSalesMain
          select SalesMainId,ClerkId,ClerkName,BusinessDay,
          case when  RecordSubType='OperatorEvent' and SubTypeDescription = @SubTypeDescription then 1 else 0 end as IsCashierClose  from  tbSalesMain
          where BusinessDay =@maxDay  and @maxDay is not null and RecordType='H'
          order by SalesMainID asc
", conn, CommandType.Text, transaction);

                // The description is the only input. The day is chosen inside the SQL, so callers
                // can't pick a different day through this method.
                comm.Parameters.Add(DataHelper.CreateParameter( "@SubTypeDescription", SqlDbType.NVarChar, 510, DataHelper.ParameterDbValue(subTypeDescription)));

                // Same connection rule as the transaction lookup: the reader owns the connection
                // only when this method opened it.
                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
            

				// Rows arrive in ascending SalesMainID order, because of the ORDER BY in the query
				// above.
				return new MxDataReader(comm.ExecuteReader(commandBehavior));
            }
            catch(Exception exception)
            {
                // Closes only a connection this method opened, because the error stops the reader
                // from ever reaching the caller.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                //rethrow exception, if not handled
                if(DataHelper.HandleException(exception))
                    throw;
            }
			// Null means the error was swallowed, not that no rows matched. No match still returns
			// an empty, non-null reader.
			return null;
		}
		public static IDataReader GetCurrentCashierInformation_Reader(string subTypeDescription)
		{
			// Uses its own connection, which closes together with the returned reader.
			return GetCurrentCashierInformation_Reader(subTypeDescription, null);
		}

        //Update
        public static int UpdateSalesMain(long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, long? parentId, DateTime? businessDay, decimal? itemDiscount, string syncToken, System.Data.SqlTypes.SqlXml additionalInfo, IDbTransaction transaction)
        {

            // Overwrites every listed column of the row whose SalesMainID matches. A column can't
            // be left unchanged, so callers must pass the current value for any field they don't
            // mean to change. The result is the affected-row count: 1 when the row exists, and 0
            // when no row has that ID or the error was swallowed.
            int result = 0;

            IDbConnection conn = null;
            try
            {
                if (transaction == null) 
                {
                    conn = DataHelper.CreateDbConnection(); 
                    conn.Open();
                }
                else 
                    conn = transaction.Connection;
                
                // SalesMainID appears only in the WHERE clause and is never in the SET list, so
                // this statement can't change a row's key.
                IDbCommand comm = DataHelper.CreateCommand(
                @"Update tbSalesMain Set 
        [RecordType] = @RecordType,
        [TransactionID] = @TransactionID,
        [RecordSubType] = @RecordSubType,
        [EntityID] = @EntityID,
        [RegisterID] = @RegisterID,
        [PollDate] = @PollDate,
        [PollCount] = @PollCount,
        [PollAmount] = @PollAmount,
        [ClerkID] = @ClerkID,
        [ClerkName] = @ClerkName,
        [CustomerID] = @CustomerID,
        [Synced] = @Synced,
        [PLUCodeID] = @PLUCodeID,
        [PLUCode] = @PLUCode,
        [SequenceNo] = @SequenceNo,
        [Flag] = @Flag,
        [ApplyTax] = @ApplyTax,
        [ItemTax] = @ItemTax,
        [PriceLevel] = @PriceLevel,
        [DateAdded] = @DateAdded,
        [SubTypeDescription] = @SubTypeDescription,
        [POSTransactionID] = @POSTransactionID,
        [TransactionVersion] = @TransactionVersion,
        [ParentId] = @ParentId,
        [BusinessDay] = @BusinessDay,
        [ItemDiscount] = @ItemDiscount,
        [SyncToken] = @SyncToken,
        [AdditionalInfo] = @AdditionalInfo
 Where 
    SalesMainID = @SalesMainID
", conn, CommandType.Text, transaction);
                comm.Parameters.Add(DataHelper.CreateParameter( "@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@RecordType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordType)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@TransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@RecordSubType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordSubType)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@EntityID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@RegisterID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                // PollDate is stored as text, an NVarChar of size 20, not as a date type, so the
                // caller formats it.
                comm.Parameters.Add(DataHelper.CreateParameter( "@PollDate", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(pollDate)));
                // PollCount is a double sent as Float. The money fields (PollAmount, ItemTax,
                // ItemDiscount) are decimals sent as 8-byte Money.
                comm.Parameters.Add(DataHelper.CreateParameter( "@PollCount", SqlDbType.Float, 8, DataHelper.ParameterDbValue(pollCount)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@PollAmount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(pollAmount)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@ClerkID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(clerkID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@ClerkName", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(clerkName)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@CustomerID", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(customerID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@Synced", SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@PLUCodeID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pLUCodeID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@PLUCode", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(pLUCode)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@SequenceNo", SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@Flag", SqlDbType.Int, 4, DataHelper.ParameterDbValue(flag)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@ApplyTax", SqlDbType.Int, 4, DataHelper.ParameterDbValue(applyTax)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@ItemTax", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemTax)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@PriceLevel", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(priceLevel)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@SubTypeDescription", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(subTypeDescription)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@POSTransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionID)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@TransactionVersion", SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@ParentId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));
                // BusinessDay is bound as 4-byte SmallDateTime, which keeps only minutes: 10:15:29
                // is stored as 10:15 and 10:15:30 as 10:16. The transaction lookup above binds
                // @BusinessDay as DateTime, so a value written with seconds won't equal the value
                // the lookup sends.
                comm.Parameters.Add(DataHelper.CreateParameter( "@BusinessDay", SqlDbType.SmallDateTime, 4, DataHelper.ParameterDbValue(businessDay)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@ItemDiscount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemDiscount)));
                comm.Parameters.Add(DataHelper.CreateParameter( "@SyncToken", SqlDbType.VarChar, 36, DataHelper.ParameterDbValue(syncToken)));
                // In SqlClient a size of -1 means no fixed length, so the SqlXml document is sent
                // at full size.
                comm.Parameters.Add(DataHelper.CreateParameter( "@AdditionalInfo", SqlDbType.Xml, -1, DataHelper.ParameterDbValue(additionalInfo)));
                // ExecuteNonQuery returns the number of rows the UPDATE touched. That number
                // becomes the method's result.
                result = comm.ExecuteNonQuery();
                comm.Dispose();
            }
            catch (Exception exception)
            {
                // When HandleException returns false, result stays 0, which looks the same as
                // updating a missing row.
                if (DataHelper.HandleException(exception))
                    throw;
            }
            finally
            {
                // Runs after success or failure, so a connection this method opened is always
                // closed. A transaction's connection stays open for the caller.
                if (transaction == null) 
                    DataHelper.CloseConnection(conn);
            }
            return result;

        }
		public static int UpdateSalesMain(long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, long? parentId, DateTime? businessDay, decimal? itemDiscount, string syncToken, System.Data.SqlTypes.SqlXml additionalInfo)
		{
			// Runs the update on its own connection, which is opened and closed within this one
			// call.
			return UpdateSalesMain(salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, parentId, businessDay, itemDiscount, syncToken, additionalInfo, null);
		}

        //Insert
        public static int InsertSalesMain(out long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, long? parentId, DateTime? businessDay, decimal? itemDiscount, string syncToken, System.Data.SqlTypes.SqlXml additionalInfo, IDbTransaction transaction)
        {
            // Inserts a new row from the given values and reports the database-assigned
            // SalesMainID through the out parameter, together with the affected-row count.
            int result = 0;

            // An out parameter must be assigned on every path, including the path where the error
            // is swallowed. Starting at null means callers see null whenever the identity was not
            // read back.
            salesMainID = default(long?);

            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection();
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // The column list and VALUES list are matched by position, so a new column must go
                // at the same place in both lists and get its own parameter. SalesMainID is left
                // out because the database assigns it. The text from GetIdentity is appended to
                // return it.
                IDbCommand comm = DataHelper.CreateCommand(
                @"Insert into tbSalesMain (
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
    [ParentId],
    [BusinessDay],
    [ItemDiscount],
    [SyncToken],
    [AdditionalInfo]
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
    @ParentId,
    @BusinessDay,
    @ItemDiscount,
    @SyncToken,
    @AdditionalInfo)
" + DataHelper.GetIdentity("@SalesMainID"), conn, CommandType.Text, transaction);
                // The extra true argument sets this parameter apart from the others. Its value
                // here is the null assigned above, and the assigned ID is read back from it after
                // the command runs.
                comm.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID), true));
                comm.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordType)));
                comm.Parameters.Add(DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                comm.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordSubType)));
                comm.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                comm.Parameters.Add(DataHelper.CreateParameter("@RegisterID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                comm.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(pollDate)));
                comm.Parameters.Add(DataHelper.CreateParameter("@PollCount", SqlDbType.Float, 8, DataHelper.ParameterDbValue(pollCount)));
                comm.Parameters.Add(DataHelper.CreateParameter("@PollAmount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(pollAmount)));
                comm.Parameters.Add(DataHelper.CreateParameter("@ClerkID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(clerkID)));
                comm.Parameters.Add(DataHelper.CreateParameter("@ClerkName", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(clerkName)));
                comm.Parameters.Add(DataHelper.CreateParameter("@CustomerID", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(customerID)));
                comm.Parameters.Add(DataHelper.CreateParameter("@Synced", SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
                comm.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pLUCodeID)));
                comm.Parameters.Add(DataHelper.CreateParameter("@PLUCode", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(pLUCode)));
                comm.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));
                comm.Parameters.Add(DataHelper.CreateParameter("@Flag", SqlDbType.Int, 4, DataHelper.ParameterDbValue(flag)));
                comm.Parameters.Add(DataHelper.CreateParameter("@ApplyTax", SqlDbType.Int, 4, DataHelper.ParameterDbValue(applyTax)));
                comm.Parameters.Add(DataHelper.CreateParameter("@ItemTax", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemTax)));
                comm.Parameters.Add(DataHelper.CreateParameter("@PriceLevel", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(priceLevel)));
                comm.Parameters.Add(DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
                comm.Parameters.Add(DataHelper.CreateParameter("@SubTypeDescription", SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(subTypeDescription)));
                comm.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionID)));
                comm.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));
                comm.Parameters.Add(DataHelper.CreateParameter("@ParentId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));
                // BusinessDay is stored as SmallDateTime here too, so seconds are rounded to the
                // minute just as in the update.
                comm.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.SmallDateTime, 4, DataHelper.ParameterDbValue(businessDay)));
                comm.Parameters.Add(DataHelper.CreateParameter("@ItemDiscount", SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemDiscount)));
                comm.Parameters.Add(DataHelper.CreateParameter("@SyncToken", SqlDbType.VarChar, 36, DataHelper.ParameterDbValue(syncToken)));
                comm.Parameters.Add(DataHelper.CreateParameter("@AdditionalInfo", SqlDbType.Xml, -1, DataHelper.ParameterDbValue(additionalInfo)));

                // Must run before GetIdentityValue, because the identity is only available once
                // the command has executed.
                result = comm.ExecuteNonQuery();
                // Copies the assigned ID from the @SalesMainID parameter into the out value.
                salesMainID = DataHelper.GetIdentityValue<long>(comm, "@SalesMainID");
                comm.Dispose();
            }
            catch (Exception exception)
            {
                // When the error is swallowed, the method returns 0 and salesMainID keeps the null
                // it started with, unless the failure came after the identity was read.
                if (DataHelper.HandleException(exception))
                    throw;
            }
            finally
            {
                // Closes only a connection this method opened. Inside a caller's transaction the
                // new row stays uncommitted until the caller commits.
                if (transaction == null) 
                    DataHelper.CloseConnection(conn);
            }
            return result;
        }
		public static int InsertSalesMain(out long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID, int? registerID, string pollDate, double? pollCount, decimal? pollAmount, int? clerkID, string clerkName, string customerID, int? synced, long? pLUCodeID, string pLUCode, int? sequenceNo, int? flag, int? applyTax, decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID, int? transactionVersion, long? parentId, DateTime? businessDay, decimal? itemDiscount, string syncToken, System.Data.SqlTypes.SqlXml additionalInfo)
		{
			// Inserts on its own connection, so the row is written without a surrounding
			// transaction.
			return InsertSalesMain(out salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, parentId, businessDay, itemDiscount, syncToken, additionalInfo, null);
		}







        //Delete
        public static int DeleteSalesMain(long? salesMainID, IDbTransaction transaction)
        {

            // Removes the row with the given SalesMainID whatever its RecordType, and returns the
            // affected-row count. That count is 0 when no row matches or the error was swallowed.
            int result = 0;

            IDbConnection conn = null;
            try
            {
                // Same ownership rule as the other writes: open a private connection only when no
                // transaction is supplied.
                if (transaction == null) 
                {
                    conn = DataHelper.CreateDbConnection(); 
                    conn.Open();
                }
                else 
                    conn = transaction.Connection;
                
                // The WHERE clause names only the key, so this statement targets at most one row.
                IDbCommand comm = DataHelper.CreateCommand(
                @"Delete from tbSalesMain  Where 
    SalesMainID = @SalesMainID
", conn, CommandType.Text, transaction);
          
                comm.Parameters.Add(DataHelper.CreateParameter( "@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID)));
                // The count from ExecuteNonQuery is the method's result, so callers can tell a
                // real delete (1) from a missing row (0).
                result = comm.ExecuteNonQuery();
                comm.Dispose();
            }
            catch (Exception exception)
            {
                // A swallowed error also gives 0, the same as "no such row".
                if (DataHelper.HandleException(exception))
                    throw;
            }
            finally
            {
                // The finally block closes a private connection on every path.
                if (transaction == null) 
                    DataHelper.CloseConnection(conn);
            }
            return result;

        }
		public static int DeleteSalesMain(long? salesMainID)
		{
			// Deletes outside any transaction, using a connection that lives only for this call.
			return DeleteSalesMain(salesMainID, null);
		}







        public static IDataReader SelectSalesMain_Reader(long? salesMainID, IDbTransaction transaction)
        {

            // Reads one row by SalesMainID with every column named explicitly. These are the same
            // columns the insert writes, plus the key.
            IDbConnection conn = null;
            try
            {
                if (transaction == null) 
                {
                    conn = DataHelper.CreateDbConnection(); 
                    conn.Open();
                }
                else 
                    conn = transaction.Connection;

            

                // No nolock hint here, so the read follows normal locking, unlike the transaction
                // lookup.
                IDbCommand comm = DataHelper.CreateCommand(
                @"Select 
        [SalesMainID],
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
        [ParentId],
        [BusinessDay],
        [ItemDiscount],
        [SyncToken],
        [AdditionalInfo]
     From tbSalesMain 
  Where 
    SalesMainID = @SalesMainID
", conn, CommandType.Text, transaction);

                // The key is bound as BigInt, matching the type the insert reads back.
                comm.Parameters.Add(DataHelper.CreateParameter( "@SalesMainID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID)));

                // The reader owns the connection only when this method opened it.
                var commandBehavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
            

				// An unknown ID gives an empty, non-null reader. Only a swallowed error gives
				// null.
				return new MxDataReader(comm.ExecuteReader(commandBehavior));
            }
            catch(Exception exception)
            {
                // Closes a private connection that would otherwise stay open, since no reader
                // reached the caller.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                //rethrow exception, if not handled
                if(DataHelper.HandleException(exception))
                    throw;
            }
			// Null here means HandleException returned false, so callers must check for it before
			// reading.
			return null;
        }
		public static IDataReader SelectSalesMain_Reader(long? salesMainID)
		{
			// Reads on its own connection, which is released when the caller closes the returned
			// reader.
			return SelectSalesMain_Reader(salesMainID, null);
		}
    }
}
