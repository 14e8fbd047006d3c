/*
 * Reads and writes rows of tbExtendedPOSData, where a Synced value of 0 marks a row as still
 * pending. A typical cycle uses SelectUnSyncedItems_Reader to fetch pending rows for one action
 * type, SetTransactionsSyncedStatus to flag each row, PurgeByBusinessDay to delete flagged rows
 * older than a given business day in batches, and CheckExistsUnsyncedData_Scalar to count what is
 * still pending. Every method follows the same pattern: with a null transaction it opens its own
 * connection and releases it itself, and otherwise it runs on the transaction's connection and
 * leaves it open. Exceptions go to DataHelper.HandleException, which decides whether to rethrow;
 * if it does not, the method returns a default value.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;

namespace Brinofen.Data.LiveLink
{
  /// <summary>
  /// Stateless static data-access class. Each method builds one SQL text command, and each overload
  /// without a transaction argument forwards null, so that call runs in its own connection and is
  /// not part of any caller transaction.
  /// </summary>
  public class ExtendedPOSData
  {
    /// <summary>
    /// used By ifc 	ExtendedPOSMgr_svc			do Not delete (择拔槐胶泛 内靛)
    /// </summary>
    /// <returns>IDataReader</returns>
    public static IDataReader SelectUnSyncedItems_Reader(int actionTypeId,IDbTransaction transaction)
    {
      // Stays null if CreateDbConnection throws, so the catch block may pass null to
      // CloseConnection.
      IDbConnection conn = null;
      try
      {
        // With no transaction the method owns the connection; with one, the connection belongs to
        // the transaction's owner and must not be closed here.
        if (transaction == null)
        {
          conn = DataHelper.CreateDbConnection();
          conn.Open();
        }
        else
        {
          conn = transaction.Connection;
        }
        IDbCommand cmd = DataHelper.CreateCommand(
          @"SELECT ExtendedPosId, ActionTypeID, EntityID, 
      POSTransactionId, BusinessDay, TransactionDate, 
      DateAdded, POSData, Synced, SyncToken
      FROM tbExtendedPOSData WITH (NOLOCK)
      WHERE Synced=0
      AND ActionTypeId=@ActionTypeId
", conn, CommandType.Text, transaction);
        cmd.Parameters.Add(DataHelper.CreateParameter("@ActionTypeId", SqlDbType.Int, DataHelper.ParameterDbValue(actionTypeId)));
        // On the owned-connection path nothing closes the connection after a successful call,
        // because the reader still needs it; CloseConnection ties its lifetime to the reader, so
        // the caller owns the returned reader and must close it. Inside a transaction, Default
        // keeps the shared connection open after the reader closes.
        CommandBehavior com = (transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default);
        // The raw reader is wrapped in MxDataReader; callers see only the IDataReader interface.
        return new MxDataReader(cmd.ExecuteReader(com));
      }
      catch (Exception ex)
      {
        // The connection is closed only on failure and only when this method opened it; on success
        // the reader keeps it open.
        if (transaction == null)
            DataHelper.CloseConnection(conn);
        // When HandleException returns false the exception is swallowed and execution falls
        // through to the null return below, so callers must check for null.
        if (DataHelper.HandleException(ex)) throw;
      }
      // Reached only after a swallowed exception.
      return null;
    }

    /// <summary>
    /// used By ifc 	ExtendedPOSMgr_svc			do Not delete (择拔槐胶泛 内靛)
    /// </summary>
    /// <returns>IDataReader</returns>
    public static IDataReader SelectUnSyncedItems_Reader(int actionTypeId)
    {
      return SelectUnSyncedItems_Reader(actionTypeId,null);
    }



    /// <summary>
    /// Update Synced
    /// </summary>
    /// <returns>int</returns>
    public static int SetTransactionsSyncedStatus(long extendedPOSId,int synced,IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;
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


        // The Synced = 0 guard makes the update act as a one-time claim: a count of 1 means this
        // call flagged the row, and 0 means the id does not exist or the row was already flagged.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"Update tbExtendedPOSData
      SET Synced = @Synced
      Where ExtendedPOSId = @ExtendedPOSId
      And Synced = 0
", conn, CommandType.Text, transaction);

        cmd.Parameters.Add(DataHelper.CreateParameter("@ExtendedPOSId", SqlDbType.BigInt, DataHelper.ParameterDbValue(extendedPOSId)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Synced", SqlDbType.Int, DataHelper.ParameterDbValue(synced)));
        // Rows affected, 0 or 1 for a single id; it stays 0 if the exception is swallowed.
        count = cmd.ExecuteNonQuery();
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        // Runs on success and failure alike, but closes only a connection this method opened.
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }

    /// <summary>
    /// Update Synced
    /// </summary>
    /// <returns>int</returns>
    public static int SetTransactionsSyncedStatus(long extendedPOSId, int synced)
    {
      return SetTransactionsSyncedStatus(extendedPOSId, synced,null);
    }


    /// <summary>
    /// used By ifc 	ExtendedPOSMgr_svc			do Not delete (택廘긍 내靛)
    /// </summary>
    /// <returns>int</returns>
    public static int PurgeByBusinessDay(DateTime businessDay, int deleteCount, IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;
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
        // SET ROWCOUNT caps the DELETE at deleteCount rows, and SET ROWCOUNT 0 then lifts the cap
        // for later statements on the connection. Only rows already flagged (Synced not 0) whose
        // BusinessDay is strictly earlier than the argument are removed. In SQL Server a
        // deleteCount of 0 means no limit, so every eligible row goes at once.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"SET ROWCOUNT @DeleteCount
      DELETE FROM tbExtendedPOSData
      WHERE BusinessDay <  @BusinessDay
      AND Synced <> 0
      SET ROWCOUNT 0
", conn, CommandType.Text, transaction);
        cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDay)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@DeleteCount", SqlDbType.Int, DataHelper.ParameterDbValue(deleteCount)));
        // Counts only the DELETE, not the SET statements. For example, with deleteCount 500 and
        // 1200 eligible rows, three calls return 500, 500 and 200, and a return below deleteCount
        // shows the backlog is cleared.
        count = cmd.ExecuteNonQuery();
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }

    /// <summary>
    /// used By ifc 	ExtendedPOSMgr_svc			do Not delete (택廘긍 내靛)
    /// </summary>
    /// <returns>int</returns>
    public static int PurgeByBusinessDay(DateTime businessDay, int deleteCount)
    {
      return PurgeByBusinessDay(businessDay, deleteCount,null);
    }



    /// <summary>
    /// used By ifc 	ExtendedPOSMgr			do Not delete (乐绢乐绰瘤 犬牢)
    /// </summary>
    /// <returns>int</returns>
    public static int CheckExistsUnsyncedData_Scalar(IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;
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
        // Returns a count rather than a flag, so callers test the result for a value above 0.
        // NOLOCK reads without shared locks, so the figure can include rows from transactions that
        // have not committed yet.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"SELECT Count(*) as NumberOfRecords
      FROM tbExtendedPOSData WITH (NOLOCK)
      WHERE Synced=0
", conn, CommandType.Text, transaction);
        object o = cmd.ExecuteScalar();
        // COUNT(*) comes back from SQL Server as int, so the direct cast works; a null or DBNull
        // result is treated as 0.
        count = o == null || o == DBNull.Value ? 0 : (int)o;
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }


    /// <summary>
    /// used By ifc 	ExtendedPOSMgr			do Not delete (乐绢乐绰瘤 犬牢)
    /// </summary>
    /// <returns>int</returns>
    public static int CheckExistsUnsyncedData_Scalar()
    {
      return CheckExistsUnsyncedData_Scalar(null);
    }


    /// <summary>
    /// Updates a record in the tbExtendedPOSData table.
    /// </summary>
    public static int UpdateExtendedPOSData(long? extendedPOSId
      , int? actionTypeID
      , int? entityId
      , long? pOSTransactionId
      , DateTime? businessDay
      , DateTime? transactionDate
      , DateTime? dateAdded
      , string pOSData
      , int? synced
      , string syncToken, 
      IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;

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

        // Every column is overwritten, so the caller must supply the full row and not only the
        // changed fields. The result is 0 when no row has the given ExtendedPOSId.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"Update tbExtendedPOSData Set 
        [ActionTypeID] = @ActionTypeID,
        [EntityId] = @EntityId,
        [POSTransactionId] = @POSTransactionId,
        [BusinessDay] = @BusinessDay,
        [TransactionDate] = @TransactionDate,
        [DateAdded] = @DateAdded,
        [POSData] = @POSData,
        [Synced] = @Synced,
        [SyncToken] = @SyncToken
 Where 
    ExtendedPOSId = @ExtendedPOSId
", conn, CommandType.Text, transaction);

        cmd.Parameters.Add(DataHelper.CreateParameter("@ExtendedPOSId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(extendedPOSId)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@ActionTypeID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(actionTypeID)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@EntityId", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityId)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@POSTransactionId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionId)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@TransactionDate", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(transactionDate)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
        // A size of -1 declares varchar(max), so POSData is not truncated to a fixed length.
        cmd.Parameters.Add(DataHelper.CreateParameter("@POSData", SqlDbType.VarChar, -1, DataHelper.ParameterDbValue(pOSData)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Synced", SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
        // SyncToken is limited to 36 characters.
        cmd.Parameters.Add(DataHelper.CreateParameter("@SyncToken", SqlDbType.NVarChar, 36, DataHelper.ParameterDbValue(syncToken)));
        count = cmd.ExecuteNonQuery();
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }
    /// <summary>
    /// Same full-row update without a transaction; it runs on its own connection.
    /// </summary>
    public static int UpdateExtendedPOSData(long? extendedPOSId
      , int? actionTypeID
      , int? entityId
      , long? pOSTransactionId
      , DateTime? businessDay
      , DateTime? transactionDate
      , DateTime? dateAdded
      , string pOSData
      , int? synced
      , string syncToken)
    {
      return UpdateExtendedPOSData(extendedPOSId
      , actionTypeID
      , entityId
      , pOSTransactionId
      , businessDay
      , transactionDate
      , dateAdded
      , pOSData
      , synced
      , syncToken,
      null);
    }

    /// <summary>
    /// Inserts a record into the tbExtendedPOSData table.
    /// </summary>
    public static int InsertExtendedPOSData(out long? extendedPOSId
      , int? actionTypeID
      , int? entityId
      , long? pOSTransactionId
      , DateTime? businessDay
      , DateTime? transactionDate
      , DateTime? dateAdded
      , string pOSData
      , int? synced
      , string syncToken, 
      IDbTransaction transaction)
    {
      int count = 0;
      // Assigned first because an out parameter must be set on every path; it stays null if the
      // insert fails and the exception is swallowed.
      extendedPOSId = null;
      IDbConnection conn=null;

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

        // The text from DataHelper.GetIdentity is appended after the INSERT so the same round trip
        // also returns the new key through @ExtendedPOSId. ExtendedPOSId is not in the column
        // list, so the database generates it.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"Insert into tbExtendedPOSData (
    [ActionTypeID],
    [EntityId],
    [POSTransactionId],
    [BusinessDay],
    [TransactionDate],
    [DateAdded],
    [POSData],
    [Synced],
    [SyncToken]
) Values (
    @ActionTypeID,
    @EntityId,
    @POSTransactionId,
    @BusinessDay,
    @TransactionDate,
    @DateAdded,
    @POSData,
    @Synced,
    @SyncToken)
" + DataHelper.GetIdentity("@ExtendedPOSId"), conn, CommandType.Text, transaction);

        // This parameter is built with the extra true argument, unlike the input parameters, and
        // carries the generated key back; its initial value comes from the null assigned above.
        cmd.Parameters.Add(DataHelper.CreateParameter("@ExtendedPOSId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(extendedPOSId), true));
        cmd.Parameters.Add(DataHelper.CreateParameter("@ActionTypeID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(actionTypeID)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@EntityId", SqlDbType.Int, 4, DataHelper.ParameterDbValue(entityId)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@POSTransactionId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(pOSTransactionId)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(businessDay)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@TransactionDate", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(transactionDate)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@POSData", SqlDbType.VarChar, -1, DataHelper.ParameterDbValue(pOSData)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@Synced", SqlDbType.Int, 4, DataHelper.ParameterDbValue(synced)));
        cmd.Parameters.Add(DataHelper.CreateParameter("@SyncToken", SqlDbType.NVarChar, 36, DataHelper.ParameterDbValue(syncToken)));
        count = cmd.ExecuteNonQuery();
        // Must run after ExecuteNonQuery, because the parameter is filled only once the command
        // has executed.
        extendedPOSId = DataHelper.GetIdentityValue<long>(cmd, "@ExtendedPOSId");
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }
    /// <summary>
    /// Inserts a record into the tbExtendedPOSData table.
    /// </summary>
    public static int InsertExtendedPOSData(out long? extendedPOSId
      , int? actionTypeID
      , int? entityId
      , long? pOSTransactionId
      , DateTime? businessDay
      , DateTime? transactionDate
      , DateTime? dateAdded
      , string pOSData
      , int? synced
      , string syncToken)
    {
      return InsertExtendedPOSData(out extendedPOSId
      , actionTypeID
      , entityId
      , pOSTransactionId
      , businessDay
      , transactionDate
      , dateAdded
      , pOSData
      , synced
      , syncToken, null);
    }


    /// <summary>
    /// Deletes by primary key and returns rows affected, 0 when the id does not exist. Unlike
    /// PurgeByBusinessDay, it ignores the Synced flag.
    /// </summary>
    public static int DeleteExtendedPOSData(long? extendedPOSId, IDbTransaction transaction)
    {
      int count = 0;
      IDbConnection conn=null;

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
        // The two literal pieces are joined with a leading space on the second, which keeps the
        // table name and WHERE apart.
        IDbCommand cmd = DataHelper.CreateCommand(
          @"Delete from tbExtendedPOSData " +
          @" Where 
    ExtendedPOSId = @ExtendedPOSId
", conn, CommandType.Text, transaction);
        cmd.Parameters.Add(DataHelper.CreateParameter("@ExtendedPOSId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(extendedPOSId)));
        count = cmd.ExecuteNonQuery();
        cmd.Dispose();
      }
      catch (Exception ex)
      {
        if (DataHelper.HandleException(ex)) throw;
      }
      finally
      {
        if (transaction == null)
        {
          DataHelper.CloseConnection(conn);
        }
      }
      return count;
    }
    /// <summary>
    /// Deletes without a transaction, on its own connection.
    /// </summary>
    public static int DeleteExtendedPOSData(long? extendedPOSId)
    {
      return DeleteExtendedPOSData(extendedPOSId,null);
    }


    /// <summary>
    /// Returns a reader with zero or one row for the id; it follows the same connection-ownership
    /// rules as SelectUnSyncedItems_Reader.
    /// </summary>
    public static IDataReader SelectExtendedPOSData_Reader(long? extendedPOSId, IDbTransaction transaction)
    {
      IDbConnection conn=null;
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

        IDbCommand cmd = DataHelper.CreateCommand(
          @"Select 
        [ExtendedPOSId],
        [ActionTypeID],
        [EntityId],
        [POSTransactionId],
        [BusinessDay],
        [TransactionDate],
        [DateAdded],
        [POSData],
        [Synced],
        [SyncToken]
     From tbExtendedPOSData 
  Where 
    ExtendedPOSId = @ExtendedPOSId
", conn, CommandType.Text, transaction);

        cmd.Parameters.Add(DataHelper.CreateParameter("@ExtendedPOSId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(extendedPOSId)));

        // CloseConnection on an owned connection leaves closing to the reader's consumer; Default
        // keeps a transaction's connection open.
        CommandBehavior com = (transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default);
        return new MxDataReader(cmd.ExecuteReader(com));
      }
      catch (Exception ex)
      {
        if (transaction == null)
            DataHelper.CloseConnection(conn);
        if (DataHelper.HandleException(ex)) throw;
      }
      // Null here means the exception was swallowed, not that no row matched, because an empty
      // result still yields a reader.
      return null;
    }
    public static IDataReader SelectExtendedPOSData_Reader(long? extendedPOSId)
    {
      return SelectExtendedPOSData_Reader(extendedPOSId,null);
    }

  }
}
