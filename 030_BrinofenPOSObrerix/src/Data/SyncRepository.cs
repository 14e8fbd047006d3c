using System;
using System.Data;
using System.Linq;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.Common.Data;

namespace Brinofen.POS.Obrerix.Data
{
    /// <summary>
    /// Static data access for the tbMxTransaction tracking table and the end-of-day and
    /// business-date reads. Every method that takes an IDbTransaction runs on that transaction's
    /// connection and leaves it open; with null it opens its own connection from
    /// ObrerixConfiguration and closes it when done.
    /// </summary>
    public class SyncRepository
    {
        /// <summary>
        /// Return a list of the getDayCloses in the POS system, for the pollers to send to Obrerix
        /// </summary>
        /// <param name="processingSeq"></param>
        /// <param name="start"></param>
        /// <param name="end"></param>
        /// <returns></returns>
        public static DayCloseList GetDayCloseRecords(long processingSeq, DateTime start , DateTime end)
        {
            // The reader is built with no transaction, so it owns its own connection and closes it
            // when the reader is closed.
            return new DayCloseList(SyncRepository.GetDayCloseRecords_Reader(processingSeq ,start, end));
        }

        /// <summary>
        /// Get a list of all the sync transactions in Obrerix that matches the given (transactionType , transactionId) pair
        /// </summary>
        /// <param name="transactionType"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        public static SyncTransactionList GetSyncTransactionByTypeAndId(string transactionType, long transactionId)
        {
            return new SyncTransactionList(SyncRepository.GetSyncTransactionByTypeAndId_Reader(transactionType, transactionId));
        }

        /// <summary>
        /// Get the currentBusinessDate from Obrerix's system table
        /// </summary>
        /// <returns></returns>
        public static DateTime GetCurrentBusinessDayInSystem()
        {
           return SyncRepository.GetCurrentBusinessDayInSystem_Scalar();
        }

        /// <summary>
        /// Create the tbMxTransaction in Obrerix
        /// </summary>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static int CreateMxTransactionTable(IDbTransaction transaction)
        {
            int rowCount = 0;
			IDbConnection connection = null;
			try
			{
				if (transaction == null)
				{
					connection = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
					connection.Open();
				}
				else
					connection = transaction.Connection;

                // Both blocks are guarded by existence checks, so running this again on a database
                // that already has the table and index changes nothing. The primary key is
                // nonclustered so that the clustered index can lead with BusinessDay, which the
                // range delete and the NOT EXISTS lookups filter on.
                string sql =  @"IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES where TABLE_NAME = 'tbMxTransaction')
BEGIN
  CREATE TABLE [dbo].[tbMxTransaction](
	  [MxTransactionId] [bigint] IDENTITY(1,1) NOT NULL,
	  [TransactionType] [varchar](50) NOT NULL,
	  [TransactionId] [bigint] NOT NULL,
	  [BusinessDay] [datetime] NOT NULL,
	  [PollDate] [datetime] NOT NULL,
	  [DateAdded] [datetime] NOT NULL,
   CONSTRAINT [PK_tbMxTransaction] PRIMARY KEY NONCLUSTERED 
  (
	  [MxTransactionId] ASC
  ) ON [PRIMARY]
  ) ON [PRIMARY]
END
IF NOT EXISTS (SELECT * FROM sysindexes WHERE id = OBJECT_ID(N'[dbo].[tbMxTransaction]') AND name = N'ix_TransactionTypeTransactionIdBusinessDayPollDate')
BEGIN
	CREATE CLUSTERED INDEX [ix_TransactionTypeTransactionIdBusinessDayPollDate] ON [dbo].tbMxTransaction 
	(
		[BusinessDay],
		[TransactionType],
		[TransactionId],
		[PollDate]
	) ON [PRIMARY]
END
";
                                          
				// set up the command with the given sql and connection
				IDbCommand cmd = DataHelper.CreateCommand(sql, connection, CommandType.Text, transaction);

				// exec & close
				rowCount = cmd.ExecuteNonQuery();

				// The command is disposed only on success; when an exception is swallowed it is
				// left for finalization.
				cmd.Dispose();
			}
			catch (Exception rethrow)
			{
                // When HandleException returns false the exception is swallowed and the method
                // returns the count set so far, which is 0 here.
                if (DataHelper.HandleException(rethrow))
                    throw;
			}
			finally
			{
				// A connection borrowed from the caller's transaction is never closed here,
				// because the caller still owns it.
				if (transaction == null)
					DataHelper.CloseConnection(connection);
			}
					
			// The value comes from ExecuteNonQuery on DDL and existence checks, so callers should
			// not read it as a count of created objects.
			return rowCount;			
		}

        /// <summary>
        /// Create tbMxTransaction table in Obrerix database
        /// </summary>
        /// <returns></returns>
        public static int CreateMxTransactionTable()
        {
            return CreateMxTransactionTable(null);
        }

        /// <summary>
        /// Delete obsole data from tbMxTransaction in Obrerix database
        /// </summary>
        /// <param name="minimumDateToKeep"></param>
        /// <param name="maximumDeleteRowCount"></param>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static int DeleteMxTransactionObsoleteData(DateTime minimumDateToKeep, int maximumDeleteRowCount, IDbTransaction transaction)
        {
            int returnValue = 0;
			IDbConnection connection = null;
			try
			{
				if (transaction == null)
				{
					connection = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
					connection.Open();
				}
				else
					connection = transaction.Connection;


				// SET ROWCOUNT caps how many rows the DELETE removes, so a large purge can be
				// spread over several calls. With a cap of 0, SQL Server applies no limit and
				// every row older than minimumDateToKeep is deleted.
				string sql = @"SET ROWCOUNT @maximumDeleteRowCount
DELETE FROM tbMxTransaction
WHERE BusinessDay < @minimumDateToKeep
SET ROWCOUNT 0
";


				// set up the command with the given sql and connection
				IDbCommand cmd = DataHelper.CreateCommand(sql, connection, CommandType.Text, transaction);

				// add the parameters				
				cmd.Parameters.Add(DataHelper.CreateParameter("@minimumDateToKeep", SqlDbType.DateTime
														, DataHelper.ParameterDbValue(minimumDateToKeep)));
				// This parameter fills the SET ROWCOUNT placeholder, so it must stay an Int.
				cmd.Parameters.Add(DataHelper.CreateParameter("@maximumDeleteRowCount", SqlDbType.Int
														, DataHelper.ParameterDbValue(maximumDeleteRowCount)));				

				// exec & close
				returnValue = cmd.ExecuteNonQuery();

				cmd.Dispose();
			}
			catch (Exception rethrow)
			{
                if (DataHelper.HandleException(rethrow))
                    throw;
			}
			finally
			{
				if (transaction == null)
					DataHelper.CloseConnection(connection);
			}
					
			// This is the number of rows deleted in this call. A result equal to
			// maximumDeleteRowCount means older rows may still remain.
			return returnValue;			
		}

        /// <summary>
        /// Delete obsole data from tbMxTransaction in Obrerix database
        /// </summary>
        /// <param name="minimumDateToKeep"></param>
        /// <param name="maximumDeleteRowCount"></param>
        /// <returns></returns>
        public static int DeleteMxTransactionObsoleteData(DateTime minimumDateToKeep, int maximumDeleteRowCount)
        {
            return DeleteMxTransactionObsoleteData(minimumDateToKeep, maximumDeleteRowCount, null);
        }
        #region Internal Reader Methods

        /// <summary>
        /// Internal method that knows how to return the data reader for to GetDayCloseRecords
        /// </summary>
        /// <param name="seq"></param>
        /// <param name="startDate"></param>
        /// <param name="endDate"></param>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static IDataReader GetDayCloseRecords_Reader(long seq, DateTime startDate, DateTime endDate, IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // This returns only end-of-day rows for the given seq whose (enddate, processtime)
                // pair is not yet recorded as a 'DayClose' in tbMxTransaction. BETWEEN includes
                // both endDate and startDate. After a row is sent, the caller has to insert a
                // matching tracking record, or the row will be returned again on the next poll.
                string cmdStr = @"SELECT
    enddate BusinessDay,
    processtime PollDate
FROM dbo.eod_log l
WHERE
  seq = @seq 
  AND enddate between @startDate and @endDate
  AND NOT EXISTS (
    SELECT 1
    FROM tbMxTransaction
    WHERE TransactionType = 'DayClose'
    AND BusinessDay = l.enddate AND PollDate = l.processtime
  )
";
                IDbCommand command = DataHelper.CreateCommand(cmdStr, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@seq", SqlDbType.BigInt
                                                        , DataHelper.ParameterDbValue(seq)));
                command.Parameters.Add(DataHelper.CreateParameter("@startDate", SqlDbType.DateTime
                                                        , DataHelper.ParameterDbValue(startDate)));
                command.Parameters.Add(DataHelper.CreateParameter("@endDate", SqlDbType.DateTime
                                                        , DataHelper.ParameterDbValue(endDate)));
                                  
                // Without a transaction, the reader takes ownership of the connection and closes
                // it with CloseConnection. With a transaction, the connection stays open for the
                // caller.
                CommandBehavior b = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(command.ExecuteReader(b));
            }
            catch (Exception rethrow)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                if (DataHelper.HandleException(rethrow))
                    throw;
            }
            // This is reached only when HandleException swallows an error, so callers can get null
            // instead of a reader.
            return null;
        }

        /// <summary>
        /// This function overloads the function above. It eliminates the need to have to pass null 
        /// through to a transaction.
        /// </summary>
        /// <returns></returns>
        public static IDataReader GetDayCloseRecords_Reader(long seq, DateTime startDate, DateTime endDate)
        {
            return GetDayCloseRecords_Reader(seq, startDate, endDate, null);
        }

        /// <summary>
        /// Get the records from tbMxTransaction who matches the given (transaction type, transaction id) pair
        /// </summary>
        /// <param name="transactionType"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        public static IDataReader GetSyncTransactionByTypeAndId_Reader(string transactionType, long transactionId, IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // No date is part of this filter, so every record ever written for this type and
                // id is returned, across all business days and polls.
                string cmdStr = @"SELECT
    MxTransactionId,TransactionType,TransactionId,BusinessDay,PollDate,DateAdded
FROM tbMxTransaction
WHERE
  TransactionType = @transactionType
  AND TransactionId = @transactionId
";
                IDbCommand command = DataHelper.CreateCommand(cmdStr, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@transactionType", SqlDbType.VarChar
                                                        , DataHelper.ParameterDbValue(transactionType)));
                command.Parameters.Add(DataHelper.CreateParameter("@transactionId", SqlDbType.BigInt
                                                        , DataHelper.ParameterDbValue(transactionId)));


                CommandBehavior b = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(command.ExecuteReader(b));
            }
            catch (Exception rethrow)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                if (DataHelper.HandleException(rethrow))
                    throw;
            }
            return null;
        }

        /// <summary>
        /// Get the records from tbMxTransaction who matches the given (transaction type, transaction id) pair
        /// </summary>
        /// <param name="transactionType"></param>
        /// <param name="transactionId"></param>
        /// <returns></returns>
        public static IDataReader GetSyncTransactionByTypeAndId_Reader(string transactionType, long transactionId)
        {
            return GetSyncTransactionByTypeAndId_Reader(transactionType, transactionId, null);
        }

        /// <summary>
        /// Get the currentBusinessDate from Obrerix's system table
        /// </summary>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static DateTime GetCurrentBusinessDayInSystem_Scalar(IDbTransaction transaction)
        {
            DateTime result = DateTime.MinValue;
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // This takes the latest busidate in the system table.
                string sql = @"select top 1 busidate from system order by busidate desc
";
                object obj = DataHelper.CreateCommand(sql, conn, CommandType.Text, transaction).ExecuteScalar();
                // An empty table or a NULL busidate gives DateTime.MinValue. Callers have to treat
                // that value as "no business date" rather than as a real date.
                result = ((obj == null) || (obj == DBNull.Value)) ? DateTime.MinValue : (DateTime)obj;

                    
            }
            catch (Exception rethrow)
            {
                if (DataHelper.HandleException(rethrow))
                    throw;
            }
			finally
			{
				if (transaction == null)
					DataHelper.CloseConnection(conn);
			}
        
            return result;
        }


        /// <summary>
        /// Get the currentBusinessDate from Obrerix's system table
        /// </summary>
        /// <returns></returns>
        public static DateTime GetCurrentBusinessDayInSystem_Scalar()
        {
            return GetCurrentBusinessDayInSystem_Scalar(null);
        }

        /// <summary>
        /// Insert a tbMxTransaction record in Obrerix
        /// </summary>
        /// <param name="mxTransactionId"></param>
        /// <param name="transactionType"></param>
        /// <param name="transactionId"></param>
        /// <param name="businessDay"></param>
        /// <param name="pollDate"></param>
        /// <param name="dateAdded"></param>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static int InsertMxTransaction(out long mxTransactionId, String transactionType, Int64 transactionId, DateTime businessDay , DateTime pollDate , DateTime dateAdded, IDbTransaction transaction)
        {
			mxTransactionId = 0;
			Int32 returnValue = 0;
			IDbConnection connection = null;
			try
			{
				if (transaction == null)
				{
					connection = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
					connection.Open();
				}
				else
					connection = transaction.Connection;


				string sql = @"Insert into tbMxTransaction (
    [TransactionType],
    [TransactionId],
    [BusinessDay],
    [PollDate],
    [DateAdded]
) Values (
    @TransactionType,
    @TransactionId,
    @BusinessDay,
    @PollDate,
    @DateAdded)
" + DataHelper.GetIdentity("@MxTransactionId");
                                          
				// set up the command with the given sql and connection
				IDbCommand cmd = DataHelper.CreateCommand(sql, connection, CommandType.Text, transaction);

				// add the parameters				
				cmd.Parameters.Add(DataHelper.CreateParameter("@MxTransactionId", SqlDbType.BigInt
														, 8, DataHelper.ParameterDbValue(mxTransactionId), true));
				cmd.Parameters.Add(DataHelper.CreateParameter("@TransactionType", SqlDbType.VarChar
														, 50, DataHelper.ParameterDbValue(transactionType)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@TransactionId", SqlDbType.BigInt
														, 8, DataHelper.ParameterDbValue(transactionId)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime
														, 8, DataHelper.ParameterDbValue(businessDay)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@PollDate", SqlDbType.DateTime
														, 8, DataHelper.ParameterDbValue(pollDate)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime
														, 8, DataHelper.ParameterDbValue(dateAdded)));
				// exec & close
				returnValue = cmd.ExecuteNonQuery();
				// This reads back the output parameter that the identity SQL appended above fills
				// in. The value is valid only after ExecuteNonQuery has succeeded; if an error is
				// swallowed it stays 0.
				mxTransactionId = DataHelper.GetIdentityValue<long>(cmd, "@MxTransactionId");

				cmd.Dispose();
			}
			catch (Exception rethrow)
			{
                if (DataHelper.HandleException(rethrow))
                    throw;
			}
			finally
			{
				// On a caller's transaction the connection stays open, and the insert becomes
				// visible only when that transaction commits.
				if (transaction == null)
					DataHelper.CloseConnection(connection);
			}
					
			return returnValue;			
		}

        /// <summary>
        /// Insert a tbMxTransaction record in Obrerix
        /// </summary>
        /// <param name="mxTransactionId"></param>
        /// <param name="transactionType"></param>
        /// <param name="transactionId"></param>
        /// <param name="businessDay"></param>
        /// <param name="pollDate"></param>
        /// <param name="dateAdded"></param>
        /// <returns></returns>
        public static int InsertMxTransaction(out long mxTransactionId, String transactionType, Int64 transactionId, DateTime businessDay, DateTime pollDate, DateTime dateAdded)
        {
            return InsertMxTransaction(out mxTransactionId, transactionType, transactionId, businessDay, pollDate, dateAdded, null);
        }


        #endregion

    }
}
