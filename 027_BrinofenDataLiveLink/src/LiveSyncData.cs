/*
 * Keeps a tbLiveSync queue of (EntityID, Type, HeaderID) rows: adds rows, reads those with
 * Synced=0, sets the Synced flag by LiveSyncID, and deletes old rows once Synced=1. Every full
 * method runs on the caller's transaction connection when one is given, and otherwise opens its
 * own connection and closes it itself. The shorter overloads pass a null transaction and a timeout
 * of 0. Exceptions go to DataHelper.HandleException and are rethrown only when it returns true;
 * otherwise the method returns 0 or null.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.Data.LiveLink
{
public class LiveSyncData
{
	#region LiveSync_SelectUnsynced

	/// <summary>
	/// Returns null when the reader could not be opened, for example when an exception was not
	/// rethrown, and otherwise builds the list from every row with Synced=0.
	/// </summary>
	public static LiveSyncList SelectUnsynced()
	{
		IDataReader dataReader = SelectUnsynced_Reader();
		if (dataReader == null)
		{
			return null;
		}
		return new LiveSyncList(dataReader);
	}
	#endregion
	#region LiveSync_Insert

	/// <summary>
	/// Returns the ExecuteNonQuery row count, normally 1; Created is set from the database server
	/// clock through GetDate(), not from the caller's clock.
	/// </summary>
	public static int Insert(long entityID, string type, int headerID, SqlTransaction transaction, int timeoutValue)
	{
		int flag = 0;
		SqlConnection connection = null;
		try
		{
			// Without a transaction this method owns the connection and must close it; with one,
			// the connection belongs to the transaction and stays open for its later commands.
			if (transaction == null)
			{
				connection = DataHelper.CreateSqlConnection();
				connection.Open();
			}
			else
			{
				connection = transaction.Connection;
			}
			SqlCommand sqlCommand = DataHelper.CreateCommand("      INSERT INTO tbLiveSync(EntityID, Type, HeaderID, Created)      VALUES (@EntityID, @Type, @HeaderID, GetDate())    ", connection, CommandType.Text, transaction, timeoutValue);
			sqlCommand.Parameters.Add(new SqlParameter("@EntityID", SqlDbType.BigInt)).Value = DataHelper.ParameterDbValue(entityID);
			sqlCommand.Parameters.Add(new SqlParameter("@Type", SqlDbType.NVarChar, 100)).Value = DataHelper.ParameterDbValue(type);
			sqlCommand.Parameters.Add(new SqlParameter("@HeaderID", SqlDbType.Int)).Value = DataHelper.ParameterDbValue(headerID);
			flag = sqlCommand.ExecuteNonQuery();
		}
		catch (Exception exception)
		{
			// When HandleException returns false, the exception is not rethrown and flag keeps 0,
			// so callers see 0 rows affected.
			if (DataHelper.HandleException(exception))
			{
				throw;
			}
		}
		finally
		{
			// The check is repeated here so that a shared transaction connection is never closed,
			// whether the insert succeeded or failed.
			if (transaction == null)
			{
				DataHelper.CloseConnection(connection);
			}
		}
		return flag;
	}

	/// <summary>
	/// Uses no transaction and a timeout of 0, which is passed on to CreateCommand unchanged.
	/// </summary>
	public static int Insert(long entityID, string type, int headerID)
	{
		return LiveSyncData.Insert(entityID, type, headerID, (SqlTransaction)null, 0);
	}

	public static int Insert(long entityID, string type, int headerID, SqlTransaction transaction)
	{
		return LiveSyncData.Insert(entityID, type, headerID, transaction, 0);
	}
	#endregion
	#region LiveSync_SelectUnsynced_Reader

	/// <summary>
	/// Returns an open reader, so the connection must stay open after this method returns; the
	/// caller has to close the reader.
	/// </summary>
	public static IDataReader SelectUnsynced_Reader(SqlTransaction transaction)
	{
		SqlConnection connection = null;
		try
		{
			if (transaction == null)
			{
				connection = DataHelper.CreateSqlConnection();
				connection.Open();
			}
			else
			{
				connection = transaction.Connection;
			}
			SqlCommand sqlCommand = DataHelper.CreateCommand("      SELECT LiveSyncID, EntityID, Type, HeaderID, CONVERT(VARCHAR(40),SyncToken) AS SyncToken, Created, Updated      FROM tbLiveSync      WHERE Synced=0    ", connection, CommandType.Text, transaction, 0);
			// CloseConnection makes closing the reader also close the connection this method
			// opened, because this method cannot close it itself.
			CommandBehavior closeConnection = CommandBehavior.CloseConnection;
			// With a transaction, Default leaves the shared connection open when the reader
			// closes.
			if (transaction != null)
			{
				closeConnection = CommandBehavior.Default;
				sqlCommand.Transaction = transaction;
			}
			IDataReader mxDataReader = new MxDataReader(sqlCommand.ExecuteReader(closeConnection));
			return mxDataReader;
		}
		catch (Exception exception)
		{
			// If the command fails, no reader will ever close the connection, so an owned
			// connection is closed here; a transaction connection is left alone.
			if (transaction == null)
				DataHelper.CloseConnection(connection);
			if (DataHelper.HandleException(exception))
			{
				throw;
			}
		}
		// Reached only when HandleException returned false; SelectUnsynced then turns this null
		// into a null list.
		return null;
	}

	public static IDataReader SelectUnsynced_Reader()
	{
		return LiveSyncData.SelectUnsynced_Reader((SqlTransaction)null);
	}
	#endregion
	#region LiveSync_UpdateSynced

	/// <summary>
	/// Sets Synced for one row by LiveSyncID and returns the rows affected, 0 when no row has that
	/// ID. PurgeOld deletes only rows whose Synced is 1.
	/// </summary>
	public static int UpdateSynced(int liveSyncID, byte synced, SqlTransaction transaction, int timeoutValue)
	{
		SqlConnection connection = null;
		int flag = 0;
		try
		{
			if (transaction == null)
			{
				connection = DataHelper.CreateSqlConnection();
				connection.Open();
			}
			else
			{
				connection = transaction.Connection;
			}
			SqlCommand sqlCommand = DataHelper.CreateCommand("      UPDATE tbLiveSync      SET Synced=@Synced      WHERE LiveSyncID=@LiveSyncID    ", connection, CommandType.Text, transaction, timeoutValue);
			sqlCommand.Parameters.Add(new SqlParameter("@LiveSyncID", SqlDbType.Int)).Value = DataHelper.ParameterDbValue(liveSyncID);
			sqlCommand.Parameters.Add(new SqlParameter("@Synced", SqlDbType.TinyInt)).Value = DataHelper.ParameterDbValue((short)synced);
			flag = sqlCommand.ExecuteNonQuery();
		}
		catch (Exception exception)
		{
			if (DataHelper.HandleException(exception))
			{
				throw;
			}
		}
		finally
		{
			if (transaction == null)
			{
				DataHelper.CloseConnection(connection);
			}
		}
		return flag;
	}

	public static int UpdateSynced(int liveSyncID, byte synced)
	{
		return LiveSyncData.UpdateSynced(liveSyncID, synced, (SqlTransaction)null, 0);
	}

	public static int UpdateSynced(int liveSyncID, byte synced, SqlTransaction transaction)
	{
		return LiveSyncData.UpdateSynced(liveSyncID, synced, transaction, 0);
	}
	#endregion
	#region LiveSync_PurgeOld

	/// <summary>
	/// Deletes rows that are already synced and were created strictly before purgePriorDate; a row
	/// created exactly at that moment is kept.
	/// </summary>
	public static int PurgeOld(DateTime purgePriorDate, SqlTransaction transaction, int timeoutValue)
	{
		int flag = 0;
		SqlConnection connection = null;
		try
		{
			if (transaction == null)
			{
				connection = DataHelper.CreateSqlConnection();
				connection.Open();
			}
			else
			{
				connection = transaction.Connection;
			}
			// Unsynced rows (Synced=0) are never removed here, however old they are.
			SqlCommand sqlCommand = DataHelper.CreateCommand("      DELETE FROM tbLiveSync      WHERE Synced=1      AND Created<@PurgePriorDate      ", connection, CommandType.Text, transaction, timeoutValue);
			sqlCommand.Parameters.Add(new SqlParameter("@PurgePriorDate", SqlDbType.DateTime)).Value = DataHelper.ParameterDbValue(purgePriorDate);
			flag = sqlCommand.ExecuteNonQuery();
		}
		catch (Exception exception)
		{
			if (DataHelper.HandleException(exception))
			{
				throw;
			}
		}
		finally
		{
			if (transaction == null)
			{
				DataHelper.CloseConnection(connection);
			}
		}
		return flag;
	}

	public static int PurgeOld(DateTime purgePriorDate)
	{
		return LiveSyncData.PurgeOld(purgePriorDate, (SqlTransaction)null, 0);
	}

	public static int PurgeOld(DateTime purgePriorDate, SqlTransaction transaction)
	{
		return LiveSyncData.PurgeOld(purgePriorDate, transaction, 0);
	}
	#endregion
	#region InsertLiveSync

	/// <summary>
	/// Unlike Insert, the caller supplies SyncToken, Created and Updated, and the new row's
	/// identity is returned through liveSyncID.
	/// </summary>
	public static int InsertLiveSync(out int? liveSyncID, long? entityID, string type, int? headerID, Guid syncToken, DateTime? created, DateTime? updated, SqlTransaction transaction, int timeoutValue)
	{
		int flag = 0;
		// An out parameter must be assigned on every path, so it starts as null and stays null if
		// the insert fails and is not rethrown.
		liveSyncID = null;
		SqlConnection connection = null;
		try
		{
			if (transaction == null)
			{
				connection = DataHelper.CreateSqlConnection();
				connection.Open();
			}
			else
			{
				connection = transaction.Connection;
			}
			// Scope_Identity() runs in the same batch as the insert, so it yields the identity
			// created by this insert and writes it into the output parameter.
			SqlCommand sqlCommand = DataHelper.CreateCommand("Insert into [dbo].[tbLiveSync] (    EntityID,    Type,    HeaderID,    SyncToken,    Created,    Updated) Values (    @EntityID,    @Type,    @HeaderID,    @SyncToken,    @Created,    @Updated)    Select @LiveSyncID = Scope_Identity() ", connection, CommandType.Text, transaction, timeoutValue);
			sqlCommand.Parameters.Add(new SqlParameter("@LiveSyncID", SqlDbType.Int, 4)).Direction = ParameterDirection.Output;
			sqlCommand.Parameters.Add(new SqlParameter("@EntityID", SqlDbType.BigInt, 8)).Value = DataHelper.ParameterDbValue(entityID);
			sqlCommand.Parameters.Add(new SqlParameter("@Type", SqlDbType.NVarChar, 50)).Value = DataHelper.ParameterDbValue(type);
			sqlCommand.Parameters.Add(new SqlParameter("@HeaderID", SqlDbType.Int, 4)).Value = DataHelper.ParameterDbValue(headerID);
			sqlCommand.Parameters.Add(new SqlParameter("@SyncToken", SqlDbType.UniqueIdentifier, 16)).Value = DataHelper.ParameterDbValue((object)syncToken);
			sqlCommand.Parameters.Add(new SqlParameter("@Created", SqlDbType.DateTime, 8)).Value = DataHelper.ParameterDbValue(created);
			sqlCommand.Parameters.Add(new SqlParameter("@Updated", SqlDbType.DateTime, 8)).Value = DataHelper.ParameterDbValue(updated);
			flag = sqlCommand.ExecuteNonQuery();
			// The output value can be read only after the command has run, so this line must come
			// after ExecuteNonQuery.
			liveSyncID = DataHelper.OutputValue<int?>(sqlCommand.Parameters["@LiveSyncID"].Value);
		}
		catch (Exception exception)
		{
			if (DataHelper.HandleException(exception))
			{
				throw;
			}
		}
		finally
		{
			if (transaction == null)
			{
				DataHelper.CloseConnection(connection);
			}
		}
		return flag;
	}

	public static int InsertLiveSync(out int? liveSyncID, long? entityID, string type, int? headerID, Guid syncToken, DateTime? created, DateTime? updated)
	{
		return LiveSyncData.InsertLiveSync(out liveSyncID, entityID, type, headerID, syncToken, created, updated, (SqlTransaction)null, 0);
	}

	public static int InsertLiveSync(out int? liveSyncID, long? entityID, string type, int? headerID, Guid syncToken, DateTime? created, DateTime? updated, SqlTransaction transaction)
	{
		return LiveSyncData.InsertLiveSync(out liveSyncID, entityID, type, headerID, syncToken, created, updated, transaction, 0);
	}
	#endregion
}
}
