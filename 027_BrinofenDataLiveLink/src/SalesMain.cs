/*
 * Provides static data-access calls for the tbSalesMain table: row counts, business-day boundary
 * lookups, existence checks, inserts, updates, deletes, negating copies and sync-state changes.
 * Every main method follows one shape. With no transaction it creates and opens its own
 * connection; with one it runs on transaction.Connection inside that transaction. It builds
 * parameterized SQL text through DataHelper, executes it, and lets DataHelper.HandleException
 * decide whether a failure is rethrown or swallowed, in which case a default such as 0, "", null
 * or the DataSet as it stands is returned. Each main method has a thin overload that passes a null
 * transaction. Reader methods return an open reader the caller must close. The Synced and
 * TransactionVersion columns carry the state that most methods filter on, copy or change.
 */
namespace Brinofen.Data.LiveLink {
    using System;
    using System.Data;
    using System.Data.SqlTypes;
    using Brinofen.Common.Data;
    
    /// <summary>
    /// This class implements the AccessLayer for the SalesMain table in the database. 
    /// </summary>
    public class SalesMain {
        #region Sales Summary API

        /// <summary>
        /// Deletes up to deleteCount synced sales records older than a business day.
        /// </summary>
        public static int DeleteSyncedByBusinessDay(DateTime businessDay, int deleteCount, IDbTransaction transaction) {
            // Removes old synced rows in batches. SET ROWCOUNT caps the DELETE at deleteCount
            // rows, and the trailing SET ROWCOUNT 0 lifts the cap again so later statements on the
            // same connection, including those in a caller's transaction, are not limited. A row
            // counts as older when its BusinessDay is before businessDay, or, when BusinessDay is
            // NULL, when its PollDate text converted to datetime is before it. With deleteCount
            // 500 and 1,200 qualifying rows, the first call returns 500, so callers can repeat
            // until fewer than deleteCount come back.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;

            try {
                // A null transaction is the only case in which this method owns the connection.
                // With a transaction, the command must run on that transaction's connection, which
                // the caller keeps open and later commits or rolls back.
                if (transaction == null) {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // Synced <> 0 keeps rows still at Synced 0 out of the delete whatever their age,
                // while any nonzero Synced value qualifies. The convert(datetime, polldate)
                // fallback only applies to rows without a BusinessDay.
                strSql = 
                    @"SET ROWCOUNT @DeleteCount
      Delete from tbSalesMain where Synced <> 0 and ((businessDay is null and convert(datetime, polldate) < @BusinessDay) OR (businessDay is not null and businessDay < @BusinessDay))
      SET ROWCOUNT 0
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                // deleteCount feeds SET ROWCOUNT, where 0 means no limit, so passing 0 removes
                // every qualifying row in one statement instead of a batch.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@DeleteCount", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(deleteCount)));

                // ExecuteNonQuery reports the rows removed by the DELETE; the two SET statements
                // do not add to that count.
                rowsAffected = dbCommand.ExecuteNonQuery();

                dbCommand.Dispose();
            }
            catch (Exception ex) {
                // HandleException decides the outcome. When it returns true, the original
                // exception is rethrown with its stack intact. Otherwise the exception is
                // swallowed and the method returns rowsAffected as it stood, normally 0.
                if (DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally {
                // The finally block closes the connection only when this method opened it, on
                // success and failure alike; a connection borrowed from a caller's transaction is
                // left open for that caller.
                if (transaction == null) {
                    DataHelper.CloseConnection(dbConnection);
                }
            }

            return rowsAffected;
        }

        /// <summary>
        /// Deletes up to deleteCount synced sales records older than a business day.
        /// </summary>
        public static int DeleteSyncedByBusinessDay(DateTime businessDay, int deleteCount) {
            // Passing null makes the full overload open, use and close a connection of its own for
            // this single delete.
            return DeleteSyncedByBusinessDay(businessDay, deleteCount, null);
        }

        /// <summary>
        /// Gets the number of records in the table.
        /// </summary>
        public static int GetRecordCount_Scalar(IDbTransaction transaction) {
            // Counts every row regardless of record type or sync state. The NOLOCK hint reads
            // without waiting for locks, so the count can include rows written by transactions
            // that have not committed.
            int recordCount = 0;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select count(*) as Records from tbSalesMain with (nolock)
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                // ExecuteScalar returns the first column of the first row. count(*) always yields
                // one row, so the null and DBNull checks only guard an unexpected result, and the
                // int cast matches the type SQL Server gives count(*).
                object dbScalarValue = dbCommand.ExecuteScalar();
                recordCount = dbScalarValue == null || dbScalarValue == System.DBNull.Value ? 0 : (int)dbScalarValue;
            }
            catch (Exception ex) 
            {
                // A swallowed failure leaves recordCount at 0, which a caller cannot tell apart
                // from an empty table.
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordCount;
        }

        /// <summary>
        /// Gets the number of records in the table.
        /// </summary>
        public static int GetRecordCount_Scalar() {
            // Counts on a connection opened and closed inside the call.
            return GetRecordCount_Scalar(null);
        }

        /// <summary>
        /// Gets the number of unsynced records in the table.
        /// </summary>
        public static int GetUnsyncedRecordCount_Scalar(IDbTransaction transaction) {
            // Counts only rows with synced = 0. That is the same state the
            // SetTransactionsSyncedStatus overload without oldSynced requires before it changes a
            // row, so the figure is the number of rows that overload can still move.
            int recordCount = 0;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select count(*) as Records from tbSalesMain with (nolock) where synced=0
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                object dbScalarValue = dbCommand.ExecuteScalar();
                // Zero here means either no unsynced rows or a failure that HandleException chose
                // to swallow.
                recordCount = dbScalarValue == null || dbScalarValue == System.DBNull.Value ? 0 : (int)dbScalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordCount;
        }

        /// <summary>
        /// Gets the number of unsynced records in the table.
        /// </summary>
        public static int GetUnsyncedRecordCount_Scalar() {
            // Runs outside any caller transaction, under the same NOLOCK read as the full
            // overload.
            return GetUnsyncedRecordCount_Scalar(null);
        }

        /// <summary>
        /// Update the parent ID of a transaction voucher
        /// </summary>
        public static int UpdateParentId(long salesMainID, long parentId, IDbTransaction transaction) {
            // Sets ParentId on the rows whose SalesMainID matches and leaves every other column,
            // Synced included, as it was. The return is the number of rows changed, 0 when no row
            // has that SalesMainID.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;

            try {
                if (transaction == null) {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Update tbSalesMain Set
      ParentId = @ParentId
      Where SalesMainID = @SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                // Both ids are bound as 8-byte BigInt to match the long arguments, so values
                // beyond the int range pass through unchanged.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ParentId", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                // A failure that HandleException swallows returns 0, the same value a missing row
                // produces.
                if (DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally {
                if (transaction == null) {
                    DataHelper.CloseConnection(dbConnection);
                }
            }

            return rowsAffected;
        }

        /// <summary>
        /// Update the parent ID of a transaction voucher
        /// </summary>
        public static int UpdateParentId(long salesMainID, long parentId) {
            // Updates on a private connection, so the change stands on its own rather than joining
            // a caller's transaction.
            return UpdateParentId(salesMainID, parentId, null);
        }
        #endregion

        #region Table Overview
        /// <summary> 
        /// Gets the overview of SalesMain table.
        /// </summary>
        public static DataSet TableOverview(DataSet ds, IDbTransaction transaction) {
            // A null ds is replaced with a fresh DataSet so the fill always has a target; a
            // caller's DataSet is filled in place and the same reference is handed back.
            if (ds == null)
            {
                ds = new DataSet();
            }

            IDbConnection dbConnection = null;
            try {

                if (transaction == null) {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // Returns one row per distinct Synced value, in Synced order, with its row count
                // and the latest PollDate after converting the stored text to datetime. With rows
                // at Synced 0 and 1 the table holds two rows. A PollDate the server cannot convert
                // makes the whole query fail.
                strSql = 
                    @"Select Synced, count(*) as RecordCount, max(convert(DateTime,PollDate)) as MaxDate
      From tbSalesMain with (nolock)
      Group by Synced
      Order by Synced
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);         
   
                // FillDataset takes ds by reference and fills a table named table0. The method
                // returns whatever ds refers to afterwards; when a failure is swallowed, that is
                // the DataSet as it stood, possibly without table0.
                DataHelper.FillDataset(ref ds, dbCommand, "table0");
            }
            catch (Exception ex) {
                if (DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally {
                if (transaction == null) {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            return ds;
        }
        /// <summary> 
        /// Gets the overview of SalesMain table.
        /// </summary>
        public static DataSet TableOverview() {
            // Builds a new DataSet on a connection of its own.
            return TableOverview(null, null);
        }
        /// <summary> 
        /// Gets the overview of SalesMain table.
        /// </summary>
        public static DataSet TableOverview(DataSet ds) {
            // Fills the caller's DataSet, using a connection opened and closed inside the call.
            return TableOverview(ds, null);
        }
        /// <summary> 
        /// Gets the overview of SalesMain table.
        /// </summary>
        public static DataSet TableOverview(IDbTransaction transaction) {
            // Builds a new DataSet but reads inside the caller's transaction.
            return TableOverview(null, transaction);
        }
        #endregion

        #region Sales API
        /// <summary>
        /// Gets a record from the tbSalesMain by primary key sequence number
        /// </summary>
        public static System.Data.IDataReader GetRecordBySequenceNo_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, int sequenceNo, IDbTransaction transaction) 
        {
            // Looks up one header row, RecordType 'H', by entity, business day, register,
            // transaction and sequence number. All five must match exactly, so registerID 0 only
            // finds rows stored with register 0, unlike the lookups that treat 0 as any register.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select Top 1 * from tbSalesMain with (nolock)
         Where EntityID = @EntityID
           And BusinessDay = @BusinessDay
           And RegisterID = @RegisterID
           And TransactionID = @TransactionID
           And RecordType = 'H'
           And SequenceNo = @SequenceNo
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));

                // CommandBehavior.CloseConnection ties the connection opened here to the reader,
                // so closing the reader also closes the connection. Inside a caller's transaction
                // the default behavior, 0, leaves that connection open. In both cases the caller
                // must close or dispose the returned reader.
                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                // The data reader is wrapped in MxDataReader and returned while still open, so
                // nothing in this method closes it on success.
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                // There is no finally block, because on success the connection has to outlive this
                // method. It is closed here only on failure, and only when this method opened it.
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            // Reached only when HandleException swallows the error, so callers must allow for a
            // null reader as well as an empty one.
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by primary key sequence number
        /// </summary>
        public static System.Data.IDataReader GetRecordBySequenceNo_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, int sequenceNo) 
        {
            // The reader returned here owns a private connection, which is released when the
            // reader is closed.
            return GetRecordBySequenceNo_Reader(entityID, businessDay, registerID, transactionID, sequenceNo, null);
        }

        
        /// <summary>
        /// Gets the last transaction version
        /// </summary>
        public static System.Data.IDataReader GetLastTransactionVserion_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, IDbTransaction transaction) 
        {
            // Finds the newest header of a transaction. Rows must be headers with Synced 0 or 1,
            // and Top 1 with Order by TransactionVersion DESC picks the highest version. With
            // versions 0, 1 and 2 stored, the version-2 header is returned.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // The clause (@RegisterID = 0 or RegisterID = @RegisterID) switches the register
                // filter off for 0. registerID 0 matches every register; any other value matches
                // only that register. Rows whose Synced is neither 0 nor 1 are invisible here.
                strSql = 
                    @"Select Top 1 * from tbSalesMain with (nolock)
       Where EntityID = @EntityID
         And BusinessDay = @BusinessDay
         And (@RegisterID = 0 or RegisterID = @RegisterID)
         And TransactionID = @TransactionID
         And RecordType = 'H'
         And Synced in (0,1)
       Order by TransactionVersion DESC
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                // When no header qualifies, the reader is still returned open and its first Read
                // returns false.
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets the last transaction version
        /// </summary>
        public static System.Data.IDataReader GetLastTransactionVserion_Reader(int entityID, DateTime businessDay, int registerID, long transactionID) 
        {
            // Without a transaction the caller must close the reader to free the connection opened
            // for it.
            return GetLastTransactionVserion_Reader(entityID, businessDay, registerID, transactionID, null);
        }

        
        /// <summary>
        /// Gets a record from the tbSalesMain by unique key
        /// </summary>
        public static System.Data.IDataReader GetSales_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, IDbTransaction transaction) 
        {
            // Returns every row of the transaction that has Synced 0 or 1, covering headers and
            // other record types of all versions, ordered by SalesMainID. The register must match
            // exactly here, whereas the version-specific overload treats registerID 0 as any
            // register.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select * from tbSalesMain with (nolock)
      Where EntityID = @EntityID
      And BusinessDay = @BusinessDay
      And RegisterID = @RegisterID
      And TransactionID = @TransactionID
            And Synced in (0,1)
      Order By SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));

                // The behavior flag decides who closes the connection: the reader when this method
                // opened it, the transaction's owner otherwise.
                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by unique key
        /// </summary>
        public static System.Data.IDataReader GetSales_Reader(int entityID, DateTime businessDay, int registerID, long transactionID) 
        {
            // A connection is opened for this reader alone and closes when the reader is closed.
            return GetSales_Reader(entityID, businessDay, registerID, transactionID, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by transaction ID and version
        /// </summary>
        public static System.Data.IDataReader GetSales_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion, IDbTransaction transaction) 
        {
            // Narrows the previous overload to one TransactionVersion and lets registerID 0 stand
            // for any register. Rows still need Synced 0 or 1 and come back in SalesMainID order.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select * from tbSalesMain with (nolock)
      Where EntityID = @EntityID
      And BusinessDay = @BusinessDay
      And (@RegisterID = 0 or RegisterID = @RegisterID)
      And TransactionID = @TransactionID
      And TransactionVersion=@TransactionVersion
      And Synced in (0,1)
      Order By SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                // TransactionVersion is compared with =, so rows with a NULL version never match
                // any transactionVersion passed here.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            // A null return signals a swallowed failure; an empty result arrives as an open reader
            // with no rows instead.
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by transaction ID and version
        /// </summary>
        public static System.Data.IDataReader GetSales_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion) 
        {
            return GetSales_Reader(entityID, businessDay, registerID, transactionID, transactionVersion, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by transaction ID and version
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion, IDbTransaction transaction) 
        {
            // Works as an existence test with the same filters as the version-specific
            // GetSales_Reader. It reads only the TransactionID of at most one row, so callers
            // learn presence from whether Read returns true, not from the row's content.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select top 1 TransactionID from tbSalesMain with (nolock)
           Where EntityID = @EntityID
             And BusinessDay = @BusinessDay
             And (@RegisterID = 0 or RegisterID = @RegisterID)
             And TransactionID = @TransactionID
             And TransactionVersion=@TransactionVersion
             And Synced in (0,1)
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                // The reader must be closed even when only its first Read is checked; with no
                // transaction, that close is what releases the connection.
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by transaction ID and version
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion) 
        {
            // Checks existence on a separate connection, so rows written but not committed by a
            // caller's transaction are seen only through the NOLOCK read.
            return CheckExists_Reader(entityID, businessDay, registerID, transactionID, transactionVersion, null);
        }

        /// <summary>
        /// Deletes a record from the tbSalesMain
        /// </summary>
        public static int DeleteTransaction(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion, IDbTransaction transaction) 
        {
            // Deletes every row of one transaction version, whatever its record type or Synced
            // value. The register must match exactly, so registerID 0 deletes only rows stored
            // with register 0. The return is the number of rows removed, 0 when that version does
            // not exist.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;
            
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Delete from tbSalesMain
            Where EntityID = @EntityID
            And BusinessDay = @BusinessDay
            And RegisterID = @RegisterID
            And TransactionID = @TransactionID
            And TransactionVersion=@TransactionVersion
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
               
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                // A swallowed failure returns 0 like a missing version; when a caller's
                // transaction is in use, rolling it back is up to that caller.
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            
            return rowsAffected;
        }

        /// <summary>
        /// Deletes a record from the tbSalesMain
        /// </summary>
        public static int DeleteTransaction(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion) 
        {
            // The delete runs and commits on its own connection, outside any caller transaction.
            return DeleteTransaction(entityID, businessDay, registerID, transactionID, transactionVersion, null);
        }

        /// <summary>
        /// Creates a negated series of records from the last transaction
        /// </summary>
        public static int NegateLastTransaction(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion, IDbTransaction transaction) 
        {
            // Appends a reversing copy of one transaction version. Every row of that version is
            // inserted again with PollCount, PollAmount and ItemTax multiplied by -1,
            // TransactionVersion raised by 1, DateAdded set to the server time, Synced 0 and
            // SyncToken NULL. A row with PollCount 2, PollAmount 10.00 and ItemTax 0.80 at version
            // 1 yields a copy with -2, -10.00 and -0.80 at version 2. The original rows stay
            // untouched.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;
            
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // Values move by position, so the INSERT column list and the SELECT list must keep
                // the same order. ItemDiscount and AdditionalInfo are not in either list, so the
                // new rows take whatever the table supplies for those columns.
                strSql = 
                    @"INSERT INTO tbSalesMain (
      RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount,
      PollAmount, ClerkID, ClerkName, CustomerID, PLUCodeID, PLUCode, SequenceNo, Flag, ApplyTax,
      ItemTax, PriceLevel, SubTypeDescription, POSTransactionID, ParentId, BusinessDay, TransactionVersion, DateAdded, Synced, SyncToken
      )
      ( SELECT
      RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount * -1,
      PollAmount * -1, ClerkID, ClerkName, CustomerID, PLUCodeID, PLUCode, SequenceNo, Flag, ApplyTax,
      ItemTax * -1, PriceLevel, SubTypeDescription, POSTransactionID, ParentId, BusinessDay, TransactionVersion + 1, GetDate(), 0, NULL
      FROM tbSalesMain
      Where EntityID = @EntityID
      And BusinessDay = @BusinessDay
      And RegisterID = @RegisterID
      And TransactionID = @TransactionID
      And TransactionVersion=@TransactionVersion)
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
               
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                // Nothing checks whether version + 1 already exists: calling this twice for the
                // same version inserts two sets of copies at the same new version. rowsAffected is
                // the number of rows copied, 0 when the source version has no rows.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            
            return rowsAffected;
        }

        /// <summary>
        /// Creates a negated series of records from the last transaction
        /// </summary>
        public static int NegateLastTransaction(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion) 
        {
            // Creates the negated copies on a connection of its own.
            return NegateLastTransaction(entityID, businessDay, registerID, transactionID, transactionVersion, null);
        }

        /// <summary>
        /// Returns checksum information for a specific business day
        /// </summary>
        public static System.Data.IDataReader GetChecksumByBusinessDate_Reader(DateTime businessDay, IDbTransaction transaction) 
        {
            // Sums PollCount and PollAmount over the RecordType 'F' rows with subtype Checksum on
            // the business day. No EntityID filter is applied, so rows of every entity are added
            // together.
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // An aggregate without GROUP BY always returns exactly one row, and ISNULL turns
                // the NULL sums of an empty day into 0, so the reader always has one row. Checksum
                // rows with counts 3 and 5 give PollCount 8.
                strSql = 
                    @"SELECT 
        ISNULL(sum(PollCount),0) PollCount, 
        ISNULL(sum(PollAmount),0) PollAmount
        FROM tbSalesMain
        WHERE BusinessDay = @BusinessDay AND
        RecordType = 'F' AND
        RecordSubType = 'Checksum'
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                // The single-row result is still delivered as a reader, so the caller reads it
                // once and must then close it.
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns checksum information for a specific business day
        /// </summary>
        public static System.Data.IDataReader GetChecksumByBusinessDate_Reader(DateTime businessDay) 
        {
            // Totals are read on a separate connection that closes with the reader.
            return GetChecksumByBusinessDate_Reader(businessDay, null);
        }

        /// <summary>
        /// Gets the close time of the business day before the given one, or "" if none exists.
        /// </summary>
        public static string GetPreviousDayCloseTime_Scalar(DateTime businessDay, IDbTransaction transaction) {
            // Returns the PollDate text of the latest RecordType 'C' DayClose row on any business
            // day strictly before businessDay, across all entities. Ordering by BusinessDay desc,
            // then PollDate desc, picks the nearest earlier day first and the highest PollDate
            // within it. If days D-3 and D-1 both have closes, the last close of D-1 is returned.
            string recordValue = "";
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // PollDate is ordered by its stored text, so the highest value is the latest
                // moment only while all values share one sortable format.
                strSql = 
                    @"select top 1 PollDate
          from tbSalesMain
          where BusinessDay < @BusinessDay
            and RecordType = 'C'
            and RecordSubType = 'DayClose'
          order by BusinessDay desc, PollDate desc
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                object scalarValue = dbCommand.ExecuteScalar();
                // ExecuteScalar gives null when no row matches and DBNull when PollDate is NULL,
                // and both become "". The string cast follows from PollDate being a text column,
                // the same type the NVarChar @PollDate parameters in this class bind.
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? "" : (string)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the close time of the business day before the given one, or "" if none exists.
        /// </summary>
        public static string GetPreviousDayCloseTime_Scalar(DateTime businessDay) {
            // Looks up the previous close on a connection of its own.
            return GetPreviousDayCloseTime_Scalar(businessDay, null);
        }

        /// <summary>
        /// Gets the last transaction time of the business day before the given one, or "" if none exists.
        /// </summary>
        public static string GetPreviousDayLastTransactionTime_Scalar(DateTime businessDay, IDbTransaction transaction) {
            // Runs the same search as the previous-close lookup, but over header rows of any
            // subtype. It returns the PollDate of the last header on the nearest earlier business
            // day that has one, across all entities.
            string recordValue = "";
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 PollDate
          from tbSalesMain
          where BusinessDay < @BusinessDay
            and RecordType = 'H'
          order by BusinessDay desc, PollDate desc
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                object scalarValue = dbCommand.ExecuteScalar();
                // An empty string means no earlier header exists or HandleException swallowed a
                // failure.
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? "" : (string)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the last transaction time of the business day before the given one, or "" if none exists.
        /// </summary>
        public static string GetPreviousDayLastTransactionTime_Scalar(DateTime businessDay) {
            // Searches earlier business days on a private connection.
            return GetPreviousDayLastTransactionTime_Scalar(businessDay, null);
        }

        /// <summary>
        /// Gets the last transaction time of the business day, or "" if none exists.
        /// </summary>
        public static string GetLastTransactionTime_Scalar(DateTime businessDay, IDbTransaction transaction) {
            // With BusinessDay fixed to one value, the BusinessDay desc ordering has no effect,
            // and PollDate desc alone picks the latest header time of that day across all
            // entities.
            string recordValue = "";
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 PollDate
          from tbSalesMain
          where BusinessDay = @BusinessDay
            and RecordType = 'H'
          order by BusinessDay desc, PollDate desc
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                object scalarValue = dbCommand.ExecuteScalar();
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? "" : (string)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the last transaction time of the business day, or "" if none exists.
        /// </summary>
        public static string GetLastTransactionTime_Scalar(DateTime businessDay) {
            // Reads the day's last header time outside any caller transaction.
            return GetLastTransactionTime_Scalar(businessDay, null);
        }

        /// <summary>
        /// Gets the open time of the next existing business day after the given one, or "" if none exists.
        /// </summary>
        public static string GetNextDayOpenTime_Scalar(DateTime businessDay, IDbTransaction transaction) {
            // Mirrors the previous-day lookups: ascending order on BusinessDay, then PollDate,
            // finds the earliest DayOpen row on the nearest later business day. With opens on D+1
            // and D+4, it returns the first open time of D+1.
            string recordValue = "";
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 PollDate
          from tbSalesMain
          where BusinessDay > @BusinessDay
            and RecordType = 'C'
            and RecordSubType = 'DayOpen'
          order by BusinessDay, PollDate
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                object scalarValue = dbCommand.ExecuteScalar();
                // No later DayOpen row gives "" rather than null, the same convention the other
                // time lookups use.
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? "" : (string)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the open time of the next existing business day after the given one, or "" if none exists.
        /// </summary>
        public static string GetNextDayOpenTime_Scalar(DateTime businessDay) {
            return GetNextDayOpenTime_Scalar(businessDay, null);
        }

        /// <summary>
        /// Gets the open time of the business day, or "" if none exists.
        /// </summary>
        public static string GetOpenTime_Scalar(DateTime businessDay, IDbTransaction transaction) {
            // Takes the lowest PollDate among the day's DayOpen rows, so when a day has two opens
            // the first is returned. GetCloseTime_Scalar sorts the other way and returns the last
            // close.
            string recordValue = "";
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 PollDate
          from tbSalesMain
          where BusinessDay = @BusinessDay
            and RecordType = 'C'
            and RecordSubType = 'DayOpen'
          order by PollDate
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                object scalarValue = dbCommand.ExecuteScalar();
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? "" : (string)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the open time of the business day, or "" if none exists.
        /// </summary>
        public static string GetOpenTime_Scalar(DateTime businessDay) {
            return GetOpenTime_Scalar(businessDay, null);
        }

        /// <summary>
        /// Gets the business day of the first existing business day, or null if none exists.
        /// </summary>
        public static DateTime? GetFirstDayOpenDate_Scalar(IDbTransaction transaction) {
            // Returns DateTime? rather than text because it reads BusinessDay, not PollDate.
            // Ascending order with Top 1 gives the oldest business day that has a DayOpen row,
            // across all entities.
            DateTime? recordValue = null;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // This query only excludes NULL business days, so a row stored with 1900-01-01
                // would come back as the first day. The latest-open lookup and both close-date
                // lookups filter with BusinessDay > '1900-01-01' instead.
                strSql = 
                    @"select top 1 BusinessDay
          from tbSalesMain
          where BusinessDay is not null
            and RecordType = 'C'
            and RecordSubType = 'DayOpen'
          order by BusinessDay
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                object scalarValue = dbCommand.ExecuteScalar();
                // The boxed DateTime from ExecuteScalar unboxes through the DateTime? cast, and no
                // DayOpen row yields null.
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? null : (DateTime?)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the business day of the first existing business day, or null if none exists.
        /// </summary>
        public static DateTime? GetFirstDayOpenDate_Scalar() {
            return GetFirstDayOpenDate_Scalar(null);
        }

        /// <summary>
        /// Gets the business day of the latest existing business day, or null if none exists.
        /// </summary>
        public static DateTime? GetLatestDayOpenDate_Scalar(IDbTransaction transaction) {
            // Descending order on BusinessDay returns the most recent business day with a DayOpen
            // row. The > '1900-01-01' filter drops NULL days and that placeholder date, which
            // ListDuplicateTransactions_Reader returns in place of a NULL BusinessDay.
            DateTime? recordValue = null;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 BusinessDay
            from tbSalesMain
           where BusinessDay > '1900-01-01'
             and RecordType = 'C'
             and RecordSubType = 'DayOpen'
           order by BusinessDay desc
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                object scalarValue = dbCommand.ExecuteScalar();
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? null : (DateTime?)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the business day of the latest existing business day, or null if none exists.
        /// </summary>
        public static DateTime? GetLatestDayOpenDate_Scalar() {
            return GetLatestDayOpenDate_Scalar(null);
        }

        /// <summary>
        /// Gets the business day of the first existing business day close, or null if none exists.
        /// </summary>
        public static DateTime? GetFirstDayCloseDate_Scalar(IDbTransaction transaction) {
            // Uses ascending BusinessDay order and returns the oldest business day with a DayClose
            // row, skipping NULL and 1900-01-01 days.
            DateTime? recordValue = null;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 BusinessDay
            from tbSalesMain
           where BusinessDay > '1900-01-01'
             and RecordType = 'C'
             and RecordSubType = 'DayClose'
           order by BusinessDay
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                object scalarValue = dbCommand.ExecuteScalar();
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? null : (DateTime?)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the business day of the first existing business day close, or null if none exists.
        /// </summary>
        public static DateTime? GetFirstDayCloseDate_Scalar() {
            return GetFirstDayCloseDate_Scalar(null);
        }

        /// <summary>
        /// Gets the business day of the latest existing business day close, or null if none exists.
        /// </summary>
        public static DateTime? GetLatestDayCloseDate_Scalar(IDbTransaction transaction) {
            // Returns the newest business day with a DayClose row. If GetLatestDayOpenDate_Scalar
            // returns a later day, that day has an open row but no close row yet.
            DateTime? recordValue = null;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 BusinessDay
            from tbSalesMain
           where BusinessDay > '1900-01-01'
             and RecordType = 'C'
             and RecordSubType = 'DayClose'
           order by BusinessDay desc
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                object scalarValue = dbCommand.ExecuteScalar();
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? null : (DateTime?)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the business day of the latest existing business day close, or null if none exists.
        /// </summary>
        public static DateTime? GetLatestDayCloseDate_Scalar() {
            return GetLatestDayCloseDate_Scalar(null);
        }

        /// <summary>
        /// Gets the close time of the business day, or "" if none exists.
        /// </summary>
        public static string GetCloseTime_Scalar(DateTime businessDay, IDbTransaction transaction) {
            // Descending PollDate order returns the last DayClose time of the given day, so a day
            // with two close rows reports the later one.
            string recordValue = "";
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"select top 1 PollDate
          from tbSalesMain
          where BusinessDay = @BusinessDay
            and RecordType = 'C'
            and RecordSubType = 'DayClose'
          order by PollDate desc
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                object scalarValue = dbCommand.ExecuteScalar();
                // With no DayClose row the result is "", which callers cannot tell apart from a
                // swallowed failure.
                recordValue = scalarValue == null || scalarValue == System.DBNull.Value ? "" : (string)scalarValue;
            }
            catch (Exception ex) 
            {
                if (DataHelper.HandleException(ex)) 
                {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }   
            return recordValue;
        }

        /// <summary>
        /// Gets the close time of the business day, or "" if none exists.
        /// </summary>
        public static string GetCloseTime_Scalar(DateTime businessDay) {
            return GetCloseTime_Scalar(businessDay, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by unique clerk and PLU
        /// </summary>
        public static System.Data.IDataReader GetRecordByClerkPLU_Reader(int entityID, DateTime businessDay, long clerkID, string recordType, string recordSubType, long pLUCodeID, string pLUCode, IDbTransaction transaction) 
        {
            // Matches rows of one entity and business day by clerk, record type and PLU, naming
            // the columns instead of using *. Unlike the Top 1 lookups, it returns every matching
            // row, in no defined order.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // ISNULL on both sides makes NULL and an empty string equal, so passing null or ""
                // for recordSubType or pLUCode finds rows whose stored value is NULL or empty.
                strSql = 
                    @"Select SalesMainID,RecordType,TransactionID,RecordSubType,EntityID,RegisterID,PollDate,PollCount,PollAmount,ClerkID,ClerkName,CustomerID,Synced,PLUCodeID,PLUCode,SequenceNo,Flag,ApplyTax,ItemTax,PriceLevel,DateAdded,SubTypeDescription,POSTransactionID,TransactionVersion,SyncToken,ParentId,BusinessDay
          from tbSalesMain with (nolock)
          Where EntityID = @EntityID
          And BusinessDay = @BusinessDay
          And ClerkID = @ClerkID
          And RecordType = @RecordType
          And ISNULL(RecordSubType, '') = ISNULL(@RecordSubType, '')
          And PLUCodeID = @PLUCodeID
          And ISNULL(PLUCode, '') = ISNULL(@PLUCode, '')
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                // ClerkID and PLUCodeID are bound as BigInt from long arguments, while the
                // CheckExists_Reader overloads bind ClerkID as Int from an int.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(clerkID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(pLUCodeID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCode", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(pLUCode)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by unique clerk and PLU
        /// </summary>
        public static System.Data.IDataReader GetRecordByClerkPLU_Reader(int entityID, DateTime businessDay, long clerkID, string recordType, string recordSubType, long pLUCodeID, string pLUCode) 
        {
            // The reader opened by this overload holds its own connection until closed.
            return GetRecordByClerkPLU_Reader(entityID, businessDay, clerkID, recordType, recordSubType, pLUCodeID, pLUCode, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by unique records
        /// </summary>
        public static System.Data.IDataReader GetRecordByRecordType_Reader(int entityID, string pollDate, long transactionID, string recordType, string recordSubType, int transactionVersion, IDbTransaction transaction) 
        {
            // Finds one row by transaction, PollDate, record type and entity. PollDate is bound as
            // NVarChar and compared as text, so the argument must equal the stored string exactly.
            // There is no NOLOCK hint here, so the read waits for locks held by other
            // transactions.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // ISNULL(RecordSubType, '') IN (@RecordSubType, '') accepts rows whose subtype
                // equals the argument and also rows with no subtype. With recordSubType 'Sales',
                // both 'Sales' and NULL rows qualify; with null, only NULL or empty rows do,
                // because IN never matches a NULL item.
                strSql = 
                    @"Select Top 1 * from tbSalesMain
       Where TransactionID = @TransactionID
         And PollDate = @PollDate
         And RecordType = @RecordType
         And EntityID = @EntityID
         And ISNULL(RecordSubType, '') IN (@RecordSubType, '')
         And ISNULL(TransactionVersion, 0) = ISNULL(@TransactionVersion, 0)
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));
                // A stored NULL TransactionVersion is read as 0, so transactionVersion 0 also
                // finds rows that have no version.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(transactionVersion)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by unique records
        /// </summary>
        public static System.Data.IDataReader GetRecordByRecordType_Reader(int entityID, string pollDate, long transactionID, string recordType, string recordSubType, int transactionVersion) 
        {
            // Reads on a connection that lives as long as the returned reader.
            return GetRecordByRecordType_Reader(entityID, pollDate, transactionID, recordType, recordSubType, transactionVersion, null);
        }
        /// <summary>
        /// Gets records from the tbSalesMain by unique records
        /// </summary>
        public static System.Data.IDataReader GetRecordsByRecordType_Reader(int entityID, DateTime businessDay, string pollDate, long transactionID, string recordType, string recordSubType, int transactionVersion, IDbTransaction transaction) 
        {
            // Applies the same matching rules as GetRecordByRecordType_Reader plus an exact
            // BusinessDay, and has no Top 1, so every qualifying row is returned in no defined
            // order.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select * from tbSalesMain
      Where TransactionID = @TransactionID
      And PollDate = @PollDate
      And RecordType = @RecordType
      And EntityID = @EntityID
      And BusinessDay = @BusinessDay
      And ISNULL(RecordSubType, '') IN (@RecordSubType, '')
      And ISNULL(TransactionVersion, 0) = ISNULL(@TransactionVersion, 0)
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(transactionVersion)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets records from the tbSalesMain by unique records
        /// </summary>
        public static System.Data.IDataReader GetRecordsByRecordType_Reader(int entityID, DateTime businessDay, string pollDate, long transactionID, string recordType, string recordSubType, int transactionVersion) 
        {
            // Returns all matching rows on a private connection.
            return GetRecordsByRecordType_Reader(entityID, businessDay, pollDate, transactionID, recordType, recordSubType, transactionVersion, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by unique records
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, string pollDate, long transactionID, string recordType, string recordSubType, IDbTransaction transaction) 
        {
            // Looks for the highest-version row of a record identified by transaction, PollDate
            // text, type, subtype and entity. TransactionVersion >= 0 leaves out rows with NULL or
            // negative versions. The subtype must match after ISNULL, so a null argument matches
            // only rows without a subtype, unlike the IN rule of GetRecordByRecordType_Reader.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select Top 1 * from tbSalesMain
       Where TransactionID = @TransactionID
         And PollDate = @PollDate
         And TransactionVersion >= 0
         And RecordType = @RecordType
         And EntityID = @EntityID
         And ISNULL(RecordSubType, '') = ISNULL(@RecordSubType, '')
       Order by TransactionVersion DESC
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by unique records
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, string pollDate, long transactionID, string recordType, string recordSubType) 
        {
            // Checks for the record outside any caller transaction.
            return CheckExists_Reader(entityID, pollDate, transactionID, recordType, recordSubType, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by POS Transaction ID and version
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, string pollDate, long pOSTransactionID, long transactionVersion, IDbTransaction transaction) 
        {
            // Identifies a header by its POSTransactionID instead of TransactionID, together with
            // entity, PollDate text and version. transactionVersion arrives as a long and is bound
            // as BigInt; the server compares it numerically with the stored version.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select Top 1 * from tbSalesMain
      Where EntityID = @EntityID
      And PollDate = @PollDate
      And POSTransactionID = @POSTransactionID
      And TransactionVersion = @TransactionVersion
      And RecordType = 'H'
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(pOSTransactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionVersion)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain by POS Transaction ID and version
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, string pollDate, long pOSTransactionID, long transactionVersion) 
        {
            // The existence check gets a connection that closes with the reader.
            return CheckExists_Reader(entityID, pollDate, pOSTransactionID, transactionVersion, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, DateTime businessDay, string recordType, string recordSubType, IDbTransaction transaction) 
        {
            // Checks whether an entity has any row of a type and subtype on a business day and
            // returns the one with the highest TransactionVersion. The subtype comparison treats
            // NULL and "" alike.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select Top 1 * from tbSalesMain
          Where
            BusinessDay = @BusinessDay
            And RecordType = @RecordType
            And ISNULL(RecordSubType, '') = ISNULL(@RecordSubType, '')
            And EntityID = @EntityID
          Order by TransactionVersion DESC
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(int entityID, DateTime businessDay, string recordType, string recordSubType) 
        {
            // Runs the business-day existence check on a connection of its own.
            return CheckExists_Reader(entityID, businessDay, recordType, recordSubType, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(DateTime businessDay, string recordType, string recordSubType, int registerID, int clerkID, string clerkName, long pLUCodeID, string pLUCode, IDbTransaction transaction) 
        {
            // Matches across all entities, since no EntityID is filtered, on business day, type,
            // subtype, register, clerk id and name, and PLU. The ISNULL comparisons make NULL and
            // empty strings interchangeable for subtype, clerk name and PLU code. The highest
            // TransactionVersion wins.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select Top 1 * from tbSalesMain
          Where
          BusinessDay = @BusinessDay
          And RecordType = @RecordType
          And ISNULL(RecordSubType, '') = ISNULL(@RecordSubType, '')
          And RegisterID = @RegisterID
          And ClerkID = @ClerkID
          And ISNULL(ClerkName,'') = ISNULL(@ClerkName,'')
          And PLUCodeID = @PLUCodeID
          And ISNULL(PLUCode,'') = ISNULL(@PLUCode,'')
          Order by TransactionVersion DESC
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(clerkID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkName", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(clerkName)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(pLUCodeID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCode", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(pLUCode)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(DateTime businessDay, string recordType, string recordSubType, int registerID, int clerkID, string clerkName, long pLUCodeID, string pLUCode) 
        {
            // The clerk-name check opens a connection bound to the reader.
            return CheckExists_Reader(businessDay, recordType, recordSubType, registerID, clerkID, clerkName, pLUCodeID, pLUCode, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(DateTime businessDay, string recordType, string recordSubType, int registerID, int clerkID, long pLUCodeID, string pLUCode, IDbTransaction transaction) 
        {
            // Runs the same search as the overload with clerkName, without the clerk name. PLUCode
            // is compared with plain = here, so a null pLUCode matches no row, and "" matches only
            // rows stored as empty, never NULL ones.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select Top 1 * from tbSalesMain
        Where BusinessDay = @BusinessDay
        And RecordType = @RecordType
        And ISNULL(RecordSubType, '') = ISNULL(@RecordSubType, '')
        And RegisterID = @RegisterID
        And ClerkID = @ClerkID
        And PLUCodeID = @PLUCodeID
        And PLUCode = @PLUCode
        Order by TransactionVersion DESC
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(clerkID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(pLUCodeID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCode", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(pLUCode)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExists_Reader(DateTime businessDay, string recordType, string recordSubType, int registerID, int clerkID, long pLUCodeID, string pLUCode) 
        {
            // This overload leaves closing the connection to whoever closes the reader.
            return CheckExists_Reader(businessDay, recordType, recordSubType, registerID, clerkID, pLUCodeID, pLUCode, null);
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExistsForEmployee_Reader(int entityID, DateTime businessDay, long transactionID, long clerkID, IDbTransaction transaction) 
        {
            // Finds the highest-version row of any record type that a given clerk has in a
            // transaction of an entity and business day. Register and Synced are not filtered, so
            // any stored version counts.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select Top 1 * from tbSalesMain
      Where
      EntityID = @EntityID
      And BusinessDay = @BusinessDay
      And TransactionID = @TransactionID
      And ClerkID = @ClerkID
      Order by TransactionVersion DESC
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(clerkID)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets a record from the tbSalesMain 
        /// </summary>
        public static System.Data.IDataReader CheckExistsForEmployee_Reader(int entityID, DateTime businessDay, long transactionID, long clerkID) 
        {
            // The clerk check runs on a private connection.
            return CheckExistsForEmployee_Reader(entityID, businessDay, transactionID, clerkID, null);
        }
        
        /// <summary>
        /// Inserts a record into the tbSalesMain 
        /// </summary>
        public static int InsertHeaderCompris(long transactionID, string recordSubType, int entityID, int registerID, string pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID, long pLUCodeID, string pLUCode, int sequenceNo, int flag, int applyTax, decimal itemTax, string subTypeDescription, long pOSTransactionID, long parentID, DateTime businessDay, int transactionVersion, int synced, out long generatedTransactionID, IDbTransaction transaction) 
        {
            // generatedTransactionID starts at 0 so the out argument is defined even when a
            // failure is swallowed; the caller then sees 0 rows and id 0.
            int rowsAffected = 0;
            generatedTransactionID = 0;
            IDbConnection dbConnection = null;
            
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }
                string strSql;
                // Inserts one header. RecordType is fixed to 'H', PriceLevel to '1' and DateAdded
                // to the server clock, and all other values come from the arguments. The trailing
                // select assigns @@IDENTITY, the last identity value generated in this
                // connection's session, to @GeneratedTransactionID.
                strSql = 
                    @"INSERT INTO tbSalesMain
      (
      RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount,
      PollAmount, ClerkID, ClerkName, CustomerID, PLUCodeID, PLUCode, SequenceNo, Flag, ApplyTax,
      ItemTax, PriceLevel, SubTypeDescription, POSTransactionID, ParentId, BusinessDay, TransactionVersion,
      Synced, DateAdded
      )
      VALUES
      (
      'H', @TransactionID, @RecordSubType, @EntityID, @RegisterID, @PollDate, @PollCount,
      @PollAmount, @ClerkID, @ClerkName, @CustomerID, @PLUCodeID, @PLUCode, @SequenceNo, @Flag, @ApplyTax,
      @ItemTax, '1', @SubTypeDescription, @POSTransactionID, @ParentId, @BusinessDay, @TransactionVersion,
      @Synced, GetDate()
      )
      select @GeneratedTransactionID=@@IDENTITY
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(recordSubType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollCount", System.Data.SqlDbType.Float, DataHelper.ParameterDbValue(pollCount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollAmount", System.Data.SqlDbType.Money, DataHelper.ParameterDbValue(pollAmount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(clerkID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkName", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(clerkName)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@CustomerID", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(customerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(pLUCodeID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCode", System.Data.SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(pLUCode)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(sequenceNo)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Flag", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(flag)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ApplyTax", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(applyTax)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ItemTax", System.Data.SqlDbType.Money, DataHelper.ParameterDbValue(itemTax)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SubTypeDescription", System.Data.SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(subTypeDescription)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(pOSTransactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ParentID", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(parentID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(transactionVersion)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Synced", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(synced)));
                // The extra true argument sets this parameter apart from the inputs; it is read
                // back through GetOutputValue after execution, starting from the 0 assigned above.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@GeneratedTransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(generatedTransactionID), true));
                
                rowsAffected = dbCommand.ExecuteNonQuery();
                // The value is only available after ExecuteNonQuery has run, so this read must
                // stay after it. Despite its name, it is the new row's identity value, not the
                // transactionID argument.
                generatedTransactionID = DataHelper.GetOutputValue<Int64>((IDbDataParameter)dbCommand.Parameters["@GeneratedTransactionID"]);
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            
            return rowsAffected;
        }
        

        /// <summary>
        /// Inserts a record into the tbSalesMain 
        /// </summary>
        public static int InsertHeaderCompris(long transactionID, string recordSubType, int entityID, int registerID, string pollDate, double pollCount, decimal pollAmount, int clerkID, string clerkName, string customerID, long pLUCodeID, string pLUCode, int sequenceNo, int flag, int applyTax, decimal itemTax, string subTypeDescription, long pOSTransactionID, long parentID, DateTime businessDay, int transactionVersion, int synced, out long generatedTransactionID)
        {
            // Inserts the header on a connection of its own and still returns the generated id
            // through the out argument.
            return InsertHeaderCompris(transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, subTypeDescription, pOSTransactionID, parentID, businessDay, transactionVersion, synced, out generatedTransactionID, null);
        }
       

        /// <summary>
        /// Gets the regular sales header records of an entity for a business day, IDbTransaction is optional
        /// </summary>
        public static System.Data.IDataReader GetRegularSalesHeaderRecords_Reader(int entityID, DateTime businessDay, IDbTransaction transaction) 
        {
            // Returns the 'H' rows with subtype 'Sales' of one entity and business day in
            // SalesMainID order. Unlike GetSales_Reader it ignores Synced, so rows in any sync
            // state are included.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Select * from tbSalesMain with (nolock)
       Where EntityID = @EntityID
         And BusinessDay = @BusinessDay
         And RecordType = 'H' And RecordSubType = 'Sales'
       Order By SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }
        
        /// <summary> Gets the regular sales header records of an entity for a business day. </summary>
        public static System.Data.IDataReader GetRegularSalesHeaderRecords_Reader(int entityID, DateTime businessDay) 
        {
            // The header list is read on a connection tied to the returned reader.
            return GetRegularSalesHeaderRecords_Reader(entityID, businessDay, null);
        }

        /// <summary>
        /// Lists the duplicate transactions
        /// </summary>
        public static System.Data.IDataReader ListDuplicateTransactions_Reader(IDbTransaction transaction) 
        {
            // Reports unsynced header keys that occur more than once. Rows with Synced 0 and
            // RecordType 'H' are grouped by entity, business day, transaction, version and
            // PollDate, and HAVING Count > 1 keeps groups of two or more. Three identical unsynced
            // headers produce one output row, not three.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // A NULL BusinessDay comes back as 1900-01-01, the same substitute
                // SetTransactionsSyncedStatus applies in its WHERE clause, so a returned row can
                // be fed straight to that method. That call updates every unsynced row with the
                // key, non-header rows included, since it does not filter on RecordType.
                strSql = 
                    @"SELECT EntityID, ISNULL(BusinessDay,'1900-01-01') BusinessDay, TransactionId, TransactionVersion, PollDate
        FROM tbsalesmain with (nolock)
       Where Synced = 0 AND RecordType = 'H'
       GROUP BY EntityID, BusinessDay, TransactionId, TransactionVersion, PollDate
      HAVING Count(TransactionId) > 1
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                // No parameters are needed, because the query covers the whole table.
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Lists the duplicate transactions
        /// </summary>
        public static System.Data.IDataReader ListDuplicateTransactions_Reader() 
        {
            // Lists duplicates on a private connection that closes with the reader.
            return ListDuplicateTransactions_Reader(null);
        }
       
        
        /// <summary>
        /// Updates a record from the tbSalesMain   
        /// </summary>    
        public static int SetTransactionsSyncedStatus(int entityID, DateTime businessDay, long transactionId, long transactionVersion, string pollDate, int synced, IDbTransaction transaction) 
        {
            // Moves matching rows from Synced 0 to the given synced value. Rows already at another
            // value are left alone, so a second call with the same key returns 0. Every record
            // type of the transaction version is updated, not just headers.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // ISNULL(BusinessDay,'1900-01-01') = @BusinessDay lets a caller reach rows whose
                // BusinessDay is NULL by passing that date.
                strSql = 
                    @"Update tbSalesMain
         SET Synced = @Synced
       Where EntityID = @EntityID
         And ISNULL(BusinessDay,'1900-01-01') = @BusinessDay
         And PollDate = @PollDate
         And TransactionID = @TransactionID
         And TransactionVersion=@TransactionVersion
         And Synced = 0
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionId", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionId)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionVersion)));
                // PollDate must equal the stored text exactly, as in the other PollDate lookups,
                // or no row is updated.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Synced", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(synced)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            
            return rowsAffected;
        }

        /// <summary>
        /// Updates a record from the tbSalesMain   
        /// </summary>    
        public static int SetTransactionsSyncedStatus(int entityID, DateTime businessDay, long transactionId, long transactionVersion, string pollDate, int synced) 
        {
            // Marks the rows on a connection of its own.
            return SetTransactionsSyncedStatus(entityID, businessDay, transactionId, transactionVersion, pollDate, synced, null);
        }
        
        /// <summary>
        /// Updates a record from the tbSalesMain   
        /// </summary>    
        public static int SetTransactionsSyncedStatus(int entityID, DateTime businessDay, long transactionId, long transactionVersion, string pollDate, int oldSynced, int newSynced, IDbTransaction transaction) 
        {
            // Acts as a compare-and-set: rows change from oldSynced to newSynced only while they
            // still hold oldSynced. With oldSynced 0 it behaves like the other overload. With
            // oldSynced 1 and newSynced 0, previously marked rows become unsynced again.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                    @"Update tbSalesMain
      SET Synced = @NewSynced
      Where EntityID = @EntityID
      And ISNULL(BusinessDay,'1900-01-01') = @BusinessDay
      And PollDate = @PollDate
      And TransactionID = @TransactionID
      And TransactionVersion=@TransactionVersion
      And Synced = @OldSynced
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionId", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionId)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.BigInt, DataHelper.ParameterDbValue(transactionVersion)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@OldSynced", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(oldSynced)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@NewSynced", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(newSynced)));

                // A result of 0 tells the caller that no row was in the oldSynced state, or that
                // the key matched nothing.
                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            
            return rowsAffected;
        }

        /// <summary>
        /// Updates a record from the tbSalesMain   
        /// </summary>    
        public static int SetTransactionsSyncedStatus(int entityID, DateTime businessDay, long transactionId, long transactionVersion, string pollDate, int oldSynced, int newSynced) 
        {
            // Changes the sync state outside any caller transaction.
            return SetTransactionsSyncedStatus(entityID, businessDay, transactionId, transactionVersion, pollDate, oldSynced, newSynced, null);
        }
        
        /// <summary>
        /// Reverse archived transaction version petty cash by Entity and Biz Day
        /// </summary>
        public static int ReverseArchivedTransactionVersionPettyCashTransactions(int entityID, DateTime businessDay, IDbTransaction transaction) {
            // Inserts sign-reversed copies of whole petty-cash transactions for one entity and
            // business day. The inner query picks each register and transaction that has
            // RecordType 'F' rows with one of the listed petty-cash subtypes and whose highest
            // version among those rows is 0 or 2. Transactions whose highest such version is 1 or
            // 3 are skipped.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // The join pulls in every row of each selected transaction, of any record type and
                // version, and each copy gets its own TransactionVersion + 1. A transaction whose
                // petty-cash rows peak at version 0 gains copies at version 1, raising that peak
                // to 1, so an immediate second call finds nothing to reverse. Order by SalesMainID
                // inserts the copies in the original row order.
                strSql = @"INSERT INTO tbSalesMain (
      RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount,
      PollAmount, ClerkID, ClerkName, CustomerID, PLUCodeID, PLUCode, SequenceNo, Flag, ApplyTax,
      ItemTax, ItemDiscount, PriceLevel, SubTypeDescription, POSTransactionID, ParentId, BusinessDay, TransactionVersion, DateAdded, Synced, SyncToken
      )
      select sm.RecordType, sm.TransactionID, sm.RecordSubType, sm.EntityID, sm.RegisterID, sm.PollDate,
      sm.PollCount * (case when sm.RecordType ='C' and sm.RecordSubType='OperatorShift' then 1 else -1 end),
      sm.PollAmount * (case when sm.RecordType ='C' and sm.RecordSubType='OperatorShift' then 1 else -1 end),
      sm.ClerkID, sm.ClerkName, sm.CustomerID, sm.PLUCodeID, sm.PLUCode, sm.SequenceNo, sm.Flag, sm.ApplyTax,
      sm.ItemTax * (case when sm.RecordType ='C' and sm.RecordSubType='OperatorShift' then 1 else -1 end),
      sm.ItemDiscount * (case when sm.RecordType ='C' and sm.RecordSubType='OperatorShift' then 1 else -1 end),
      sm.PriceLevel, sm.SubTypeDescription, sm.POSTransactionID, sm.ParentId, sm.BusinessDay, sm.TransactionVersion + 1, GetDate(), 0, NULL
      from tbSalesMain sm with (nolock)
      join (select EntityID, BusinessDay, RegisterID, TransactionID
      from tbSalesMain with (nolock)
      where EntityID = @EntityID
      and BusinessDay = @BusinessDay
      and RecordType = 'F'
      and RecordSubType in ('PaidOut', 'PaidIn', 'DrawerLoan', 'DrawerSkim', 'PettyCash', 'PC')
      group by EntityID, BusinessDay, RegisterID, TransactionID having max(TransactionVersion) in (0, 2)) PettyCash
      on sm.EntityID = PettyCash.EntityID and
      sm.BusinessDay = PettyCash.BusinessDay and
      sm.RegisterID = PettyCash.RegisterID and
      sm.TransactionID = PettyCash.TransactionID
      order by SalesMainID
";
                // PollCount, PollAmount, ItemTax and ItemDiscount are multiplied by -1, except on
                // RecordType 'C' rows with subtype OperatorShift, which keep their sign. A PaidOut
                // amount of 20.00 becomes -20.00, while an OperatorShift count of 1 stays 1. Every
                // copy gets DateAdded from the server clock, Synced 0 and SyncToken NULL.
                IDbCommand dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                if (DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally 
            {
                if (transaction == null) 
                {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            
            return rowsAffected;
        }

        /// <summary>
        /// Reverse archived transaction version petty cash by Entity and Biz Day
        /// </summary>
        public static int ReverseArchivedTransactionVersionPettyCashTransactions(int entityID, DateTime businessDay) {
            // Inserts the reversals on a connection of its own.
            return ReverseArchivedTransactionVersionPettyCashTransactions(entityID, businessDay, null);
        }

        /// <summary>
        /// Get day close by business day 
        /// </summary>
        public static System.Data.IDataReader GetDayCloseByBusinessDay_Reader(int entityID, DateTime businessDay, IDbTransaction transaction) 
        {
            // Reads DayClose rows stored as headers, RecordType 'H', which differ from the
            // RecordType 'C' DayClose rows searched by the close-time and close-date lookups. All
            // matching rows of the entity and day come back in SalesMainID order, in any sync
            // state.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                @"Select * from tbSalesMain with (nolock)
      Where EntityID = @EntityID
      And BusinessDay = @BusinessDay
      And RecordType = 'H'
      And RecordSubType = 'DayClose'
      Order By SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }
        
        /// <summary> Get day close by business day </summary>
        public static System.Data.IDataReader GetDayCloseByBusinessDay_Reader(int entityID, DateTime businessDay) 
        {
            // The reader opened here carries its own connection.
            return GetDayCloseByBusinessDay_Reader(entityID, businessDay, null);
        }

        /// <summary>
        /// Get day close by synced status 
        /// </summary>
        public static System.Data.IDataReader GetDayCloseBySynced_Reader(int entityID, int synced, IDbTransaction transaction) 
        {
            // Lists an entity's header DayClose rows in one sync state across all business days,
            // for example synced 0 for closes still at Synced 0.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                strSql = 
                @"Select * from tbSalesMain with (nolock)
      Where EntityID = @EntityID
      And RecordType = 'H'
      And RecordSubType = 'DayClose'
      AND Synced = @Synced
      Order By SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Synced", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }
        
        /// <summary> Get day close by synced status </summary>
        public static System.Data.IDataReader GetDayCloseBySynced_Reader(int entityID, int synced) 
        {
            // Reads the close rows outside any caller transaction.
            return GetDayCloseBySynced_Reader(entityID, synced, null);
        }

        /// <summary>
        /// Gets the nearest cashier open or close records before and after a poll date from the tbSalesMain
        /// </summary>
        public static System.Data.IDataReader GetLatestCashierOpenAndCloseNearby_Reader(int entityID, DateTime businessDay, int registerID, string pollDate, IDbTransaction transaction) 
        {
            // Finds the cashier open or close events of one register that bracket a moment. The
            // first branch takes the latest CashierOpen or CashierClose row with PollDate before
            // @PollDate, the second takes the earliest one after it, and UNION ALL joins them into
            // zero to two rows. With an open before the poll date and a close after it, both rows
            // come back. A row whose PollDate equals the argument is in neither branch.
            IDbConnection dbConnection = null;
            try 
            {
                if (transaction == null) 
                {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                }
                else 
                {
                    dbConnection = transaction.Connection;
                }

                string strSql;
                // Each TOP 1 with its ORDER BY sits in its own derived table because ORDER BY
                // cannot apply to a single member of a UNION. The result does not mark which row
                // came from which branch, so callers compare PollDate with the argument.
                strSql = 
                    @"SELECT * FROM (
        SELECT TOP 1 * FROM tbSalesMain WITH (NOLOCK)
        WHERE EntityID = @EntityID
        AND BusinessDay = @BusinessDay
        AND RecordType = 'C'
        AND RegisterID = @RegisterID
        AND RecordSubType in ('CashierOpen', 'CashierClose')
        AND PollDate < @PollDate
        ORDER BY PollDate DESC
      ) T1
      UNION ALL
      SELECT  * FROM (
        SELECT TOP 1 * FROM tbSalesMain WITH (NOLOCK)
        WHERE EntityID = @EntityID
	      AND BusinessDay = @BusinessDay
	      AND RecordType = 'C'
	      AND RegisterID = @RegisterID
	      AND RecordSubType in ('CashierOpen', 'CashierClose')
	      AND PollDate > @PollDate
	      ORDER BY PollDate
      ) T2
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                // PollDate is compared as text, so before and after follow the string order of the
                // stored values.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 40, DataHelper.ParameterDbValue(pollDate)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            }
            catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Gets the nearest cashier open or close records before and after a poll date from the tbSalesMain
        /// </summary>
        public static System.Data.IDataReader GetLatestCashierOpenAndCloseNearby_Reader(int entityID, DateTime businessDay, int registerID, string pollDate)
        {
            // The bracketing rows are read on a connection that closes with the reader.
            return GetLatestCashierOpenAndCloseNearby_Reader(entityID, businessDay, registerID, pollDate, null);
        }

        /// <summary>
        /// Updates a record to the tbSalesMain 
        /// </summary>
        public static int UpdateSalesMain(System.Nullable<long> salesMainID, string recordType, System.Nullable<long> transactionID, string recordSubType, System.Nullable<int> entityID, System.Nullable<int> registerID, string pollDate, System.Nullable<double> pollCount, System.Nullable<decimal> pollAmount, System.Nullable<int> clerkID, string clerkName, string customerID, System.Nullable<int> synced, System.Nullable<long> pLUCodeID, string pLUCode, System.Nullable<int> sequenceNo, System.Nullable<int> flag, System.Nullable<int> applyTax, System.Nullable<decimal> itemTax, System.Nullable<decimal> itemDiscount, string priceLevel, System.Nullable<System.DateTime> dateAdded, string subTypeDescription, System.Nullable<long> pOSTransactionID, System.Nullable<int> transactionVersion, string syncToken, System.Nullable<long> parentId, System.Nullable<System.DateTime> businessDay, System.Data.SqlTypes.SqlXml additionalInfo, IDbTransaction transaction) {
            // Rewrites every column of the row with the given SalesMainID, so it is a full replace
            // rather than a patch. A null argument writes whatever ParameterDbValue makes of null
            // into that column, and callers must pass all current values. The return is the number
            // of rows changed, 0 when the id is absent.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;
            
            try {
                if (transaction == null) {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                } else {
                    dbConnection = transaction.Connection;
                }
            
                string strSql;
                strSql = @"Update tbSalesMain Set 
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
        [ItemDiscount] = @ItemDiscount,
        [PriceLevel] = @PriceLevel,
        [DateAdded] = @DateAdded,
        [SubTypeDescription] = @SubTypeDescription,
        [POSTransactionID] = @POSTransactionID,
        [TransactionVersion] = @TransactionVersion,
        [SyncToken] = @SyncToken,
        [ParentId] = @ParentId,
        [BusinessDay] = @BusinessDay,
        [AdditionalInfo] = @AdditionalInfo
 Where 
    SalesMainID = @SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                // SalesMainID only appears in the WHERE clause and is never assigned, so the row
                // keeps its key.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordSubType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollCount", System.Data.SqlDbType.Float, 8, DataHelper.ParameterDbValue(pollCount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollAmount", System.Data.SqlDbType.Money, 8, DataHelper.ParameterDbValue(pollAmount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(clerkID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkName", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(clerkName)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@CustomerID", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(customerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Synced", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pLUCodeID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCode", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(pLUCode)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Flag", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(flag)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ApplyTax", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(applyTax)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ItemTax", System.Data.SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemTax)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ItemDiscount", System.Data.SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemDiscount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PriceLevel", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(priceLevel)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@DateAdded", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SubTypeDescription", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(subTypeDescription)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SyncToken", System.Data.SqlDbType.NVarChar, 36, DataHelper.ParameterDbValue(syncToken)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ParentId", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));
                // BusinessDay is bound as SmallDateTime, which has no seconds, so any time part is
                // rounded to the nearest minute on the way in.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.SmallDateTime, 4, DataHelper.ParameterDbValue(businessDay)));
                // AdditionalInfo is sent as an Xml parameter with size -1, the ADO.NET marker for
                // an unbounded value.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@AdditionalInfo", System.Data.SqlDbType.Xml, -1, DataHelper.ParameterDbValue(additionalInfo)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            } catch (Exception ex) {
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            } finally {
                if (transaction == null) {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
        
            return rowsAffected;
        }
        
        /// <summary>
        /// Updates a record to the tbSalesMain 
        /// </summary>
        public static int UpdateSalesMain(System.Nullable<long> salesMainID, string recordType, System.Nullable<long> transactionID, string recordSubType, System.Nullable<int> entityID, System.Nullable<int> registerID, string pollDate, System.Nullable<double> pollCount, System.Nullable<decimal> pollAmount, System.Nullable<int> clerkID, string clerkName, string customerID, System.Nullable<int> synced, System.Nullable<long> pLUCodeID, string pLUCode, System.Nullable<int> sequenceNo, System.Nullable<int> flag, System.Nullable<int> applyTax, System.Nullable<decimal> itemTax, System.Nullable<decimal> itemDiscount, string priceLevel, System.Nullable<System.DateTime> dateAdded, string subTypeDescription, System.Nullable<long> pOSTransactionID, System.Nullable<int> transactionVersion, string syncToken, System.Nullable<long> parentId, System.Nullable<System.DateTime> businessDay, System.Data.SqlTypes.SqlXml additionalInfo)
        {
            // Updates the row on a private connection.
            return UpdateSalesMain(salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, itemDiscount, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, syncToken, parentId, businessDay, additionalInfo, null);
        }
        
        /// <summary>
        /// Inserts a record to the tbSalesMain 
        /// </summary>
        public static int InsertSalesMain(out System.Nullable<long> salesMainID, string recordType, System.Nullable<long> transactionID, string recordSubType, System.Nullable<int> entityID, System.Nullable<int> registerID, string pollDate, System.Nullable<double> pollCount, System.Nullable<decimal> pollAmount, System.Nullable<int> clerkID, string clerkName, string customerID, System.Nullable<int> synced, System.Nullable<long> pLUCodeID, string pLUCode, System.Nullable<int> sequenceNo, System.Nullable<int> flag, System.Nullable<int> applyTax, System.Nullable<decimal> itemTax, System.Nullable<decimal> itemDiscount, string priceLevel, System.Nullable<System.DateTime> dateAdded, string subTypeDescription, System.Nullable<long> pOSTransactionID, System.Nullable<int> transactionVersion, string syncToken, System.Nullable<long> parentId, System.Nullable<System.DateTime> businessDay, System.Data.SqlTypes.SqlXml additionalInfo, IDbTransaction transaction) {
            int rowsAffected = 0;
            // salesMainID starts null so the out argument is defined even when a failure is
            // swallowed; a null id after the call means no key was read back.
            salesMainID = null;
            IDbConnection dbConnection = null;
            
            try {
                if (transaction == null) {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                } else {
                    dbConnection = transaction.Connection;
                }
            
                string strSql;
                // The column list omits SalesMainID, which the database generates. The text
                // DataHelper.GetIdentity returns for @SalesMainID is appended after the VALUES
                // list, and the new key is later read from that parameter. Unlike
                // InsertHeaderCompris, every column, DateAdded and PriceLevel included, comes from
                // the arguments.
                strSql = @"Insert into tbSalesMain (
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
    [BusinessDay],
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
    @ItemDiscount,
    @PriceLevel,
    @DateAdded,
    @SubTypeDescription,
    @POSTransactionID,
    @TransactionVersion,
    @SyncToken,
    @ParentId,
    @BusinessDay,
    @AdditionalInfo)
" + DataHelper.GetIdentity("@SalesMainID");
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                // @SalesMainID is added first and carries the extra true argument, like the
                // generated id in InsertHeaderCompris; its starting value is the null just
                // assigned.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID), true));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordType", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(transactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RecordSubType", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(recordSubType)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@EntityID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@RegisterID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(registerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollDate", System.Data.SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(pollDate)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollCount", System.Data.SqlDbType.Float, 8, DataHelper.ParameterDbValue(pollCount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PollAmount", System.Data.SqlDbType.Money, 8, DataHelper.ParameterDbValue(pollAmount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkID", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(clerkID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ClerkName", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(clerkName)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@CustomerID", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(customerID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Synced", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCodeID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pLUCodeID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PLUCode", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(pLUCode)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SequenceNo", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(sequenceNo)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@Flag", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(flag)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ApplyTax", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(applyTax)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ItemTax", System.Data.SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemTax)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ItemDiscount", System.Data.SqlDbType.Money, 8, DataHelper.ParameterDbValue(itemDiscount)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@PriceLevel", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(priceLevel)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@DateAdded", System.Data.SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SubTypeDescription", System.Data.SqlDbType.NVarChar, 255, DataHelper.ParameterDbValue(subTypeDescription)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@POSTransactionID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionID)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@TransactionVersion", System.Data.SqlDbType.Int, 4, DataHelper.ParameterDbValue(transactionVersion)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SyncToken", System.Data.SqlDbType.NVarChar, 36, DataHelper.ParameterDbValue(syncToken)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@ParentId", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(parentId)));
                // Uses the same SmallDateTime binding as the update, so both paths store
                // BusinessDay at minute precision.
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", System.Data.SqlDbType.SmallDateTime, 4, DataHelper.ParameterDbValue(businessDay)));
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@AdditionalInfo", System.Data.SqlDbType.Xml, -1, DataHelper.ParameterDbValue(additionalInfo)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                // This read has to follow ExecuteNonQuery, since the key exists only once the
                // insert has run.
                salesMainID = DataHelper.GetIdentityValue<Int64>(dbCommand, "@SalesMainID");
                dbCommand.Dispose();
            } catch (Exception ex) {
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            } finally {
                if (transaction == null) {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
        
            return rowsAffected;
        }
        
        /// <summary>
        /// Inserts a record to the tbSalesMain 
        /// </summary>
        public static int InsertSalesMain(out System.Nullable<long> salesMainID, string recordType, System.Nullable<long> transactionID, string recordSubType, System.Nullable<int> entityID, System.Nullable<int> registerID, string pollDate, System.Nullable<double> pollCount, System.Nullable<decimal> pollAmount, System.Nullable<int> clerkID, string clerkName, string customerID, System.Nullable<int> synced, System.Nullable<long> pLUCodeID, string pLUCode, System.Nullable<int> sequenceNo, System.Nullable<int> flag, System.Nullable<int> applyTax, System.Nullable<decimal> itemTax, System.Nullable<decimal> itemDiscount, string priceLevel, System.Nullable<System.DateTime> dateAdded, string subTypeDescription, System.Nullable<long> pOSTransactionID, System.Nullable<int> transactionVersion, string syncToken, System.Nullable<long> parentId, System.Nullable<System.DateTime> businessDay, System.Data.SqlTypes.SqlXml additionalInfo)
        {
            // Inserts on a connection of its own and passes the new key back through the out
            // argument.
            return InsertSalesMain(out salesMainID, recordType, transactionID, recordSubType, entityID, registerID, pollDate, pollCount, pollAmount, clerkID, clerkName, customerID, synced, pLUCodeID, pLUCode, sequenceNo, flag, applyTax, itemTax, itemDiscount, priceLevel, dateAdded, subTypeDescription, pOSTransactionID, transactionVersion, syncToken, parentId, businessDay, additionalInfo, null);
        }
        
        /// <summary>
        /// Deletes a record from the tbSalesMain 
        /// </summary>
        public static int DeleteSalesMain(System.Nullable<long> salesMainID, IDbTransaction transaction) {
            // Deletes by SalesMainID alone, without regard to sync state or record type, and
            // returns the number of rows removed, 0 when no row has that id.
            int rowsAffected = 0;
            IDbConnection dbConnection = null;
            
            try {
                if (transaction == null) {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                } else {
                    dbConnection = transaction.Connection;
                }
                string strSql;
                strSql = @"Delete from tbSalesMain  Where 
    SalesMainID = @SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
        
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID)));

                rowsAffected = dbCommand.ExecuteNonQuery();
                dbCommand.Dispose();
            }
            catch (Exception ex) {
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            finally {
                if (transaction == null) {
                    DataHelper.CloseConnection(dbConnection);
                }
            }
            
            return rowsAffected;
        }
        
        /// <summary>
        /// Deletes a record from the tbSalesMain 
        /// </summary>
        public static int DeleteSalesMain(System.Nullable<long> salesMainID) {
            // Deletes on a connection opened and closed inside the call.
            return DeleteSalesMain(salesMainID, null);
        }
        
        /// <summary>
        /// Gets a record from the tbSalesMain by primary key
        /// </summary>
        public static System.Data.IDataReader SelectSalesMain_Reader(System.Nullable<long> salesMainID, IDbTransaction transaction) {
            // Reads the row with the given SalesMainID with every column named, AdditionalInfo
            // included. These are the fields UpdateSalesMain writes and InsertSalesMain fills,
            // plus the key itself.
            IDbConnection dbConnection = null;
            try {
                if (transaction == null) {
                    dbConnection = DataHelper.CreateDbConnection();
                    dbConnection.Open();
                } else {
                    dbConnection = transaction.Connection;
                }
                string strSql;
                // Without NOLOCK, this read waits for locks that other transactions hold on the
                // row.
                strSql = @"Select 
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
        [ItemDiscount],
        [PriceLevel],
        [DateAdded],
        [SubTypeDescription],
        [POSTransactionID],
        [TransactionVersion],
        [SyncToken],
        [ParentId],
        [BusinessDay],
        [AdditionalInfo]
     From tbSalesMain 
  Where 
    SalesMainID = @SalesMainID
";
                IDbCommand dbCommand;
                dbCommand = DataHelper.CreateCommand(strSql, dbConnection, CommandType.Text, transaction);
                dbCommand.Parameters.Add(DataHelper.CreateParameter("@SalesMainID", System.Data.SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(salesMainID)));

                CommandBehavior cb = transaction == null ? CommandBehavior.CloseConnection : 0;
                // When no row has the id, the reader is returned open but empty; with no
                // transaction, closing it also closes the connection.
                return new MxDataReader(dbCommand.ExecuteReader(cb));
            } catch (Exception ex) {
                if (transaction == null)
                    DataHelper.CloseConnection(dbConnection);
                if(DataHelper.HandleException(ex)) {
                    throw;
                }
            }
            
            return null;
        }
        
        /// <summary>
        /// Gets a record from the tbSalesMain by primary key
        /// </summary>
        public static System.Data.IDataReader SelectSalesMain_Reader(System.Nullable<long> salesMainID) {
            // Reads the row on a connection bound to the returned reader.
            return SelectSalesMain_Reader(salesMainID, null);
        }
        #endregion
    }
}
