/*
 * Runs parameterised SQL against the POS command tables: command types, command settings and
 * command data, with one select, insert, update or delete per method. Each worker method takes an
 * optional transaction. When it is null, the method opens a connection of its own. Otherwise it
 * borrows the transaction's connection and leaves closing and committing to the caller. Select
 * methods hand back a reader that the caller must dispose. Write methods return the affected row
 * count, and they close an owned connection in a finally block. Any exception goes to
 * DataHelper.HandleException, which decides whether it is rethrown or turned into a null or zero
 * result.
 */
namespace Brinofen.Data.LiveLink{
	using System;
	using System.Data;
	using System.Data.SqlClient;
	using Brinofen.Common.Data;
	using System.ComponentModel;
	using Brinofen.BusinessObjects.LiveLink;
	using Brinofen.Data.LiveLink.Interfaces;
	
	public partial class POSCommandRepository : IPOSCommandRepository{
	


	
		#region SelectPOSCommandTypeByType_Reader
		/// <summary>
		/// Looks up command type rows by their Type string and returns an open reader over
		/// POSCommandTypeID, Type and Description. The repository's GetTypeByType reads only the
		/// first row. InsertType uses that row to choose between insert and update.
		/// </summary>
		public static IDataReader SelectPOSCommandTypeByType_Reader(string type, IDbTransaction transaction)
		{
			IDbConnection cn = null;	
			
			try
			{
				// Connection ownership is decided here and re-checked in every later step. A null
				// transaction means this call opens the connection and must also see it closed.
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					// The borrowed connection is already open and belongs to the transaction's
					// owner, so this method must never close it.
					cn = transaction.Connection;
				}
				

				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
 @"SELECT POSCommandTypeID, Type, Description
      FROM tbPOSCommandType
      WHERE Type=@Type
", 
				#endregion
	cn, CommandType.Text, transaction);

			

				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(type)));
				// With an owned connection the reader is executed with CloseConnection, so
				// disposing the reader also closes the connection. This is why the method can
				// return without a finally block. Under a transaction, Default behaviour leaves
				// the shared connection open for the caller's later commands.
				CommandBehavior commandBehavior = transaction == null
					? CommandBehavior.CloseConnection
					: CommandBehavior.Default;
				
    				
				// The caller owns the returned reader and must dispose it, as the repository's
				// using blocks do. An owned connection stays open until then.
				return new MxDataReader(command.ExecuteReader(commandBehavior));
			}
			catch(Exception ex)
			{
				// Only an owned connection is closed on failure. Closing a transaction's
				// connection here would break the caller's remaining work in that transaction.
				if (transaction == null)
					DataHelper.CloseConnection(cn);
				// HandleException returning true rethrows the original exception with its stack
				// intact. Otherwise execution falls through to the null return below.
				if (DataHelper.HandleException(ex)) throw;
			}	
			
			// Reached only when an exception was swallowed. A connection opened above is
			// closed on this path.
			return null;
			
		}
		#endregion
		#region SelectPOSCommandTypeByType_Reader - No Transaction
		/// <summary>
		/// Convenience overload that passes a null transaction, so the lookup runs on a connection
		/// opened and closed by the worker method.
		/// </summary>
		public static IDataReader SelectPOSCommandTypeByType_Reader(string type)
		{

			return SelectPOSCommandTypeByType_Reader(type, null);
		}
		#endregion
		#region SelectPOSCommandDataByType_Reader
		/// <summary>
		/// Returns every command data row of one Type. ORDER BY ApplyDate DESC puts the row with
		/// the latest apply date first. That is why GetDataByType can take dr.Read() once and treat
		/// the result as the most recent entry.
		/// </summary>
		public static IDataReader SelectPOSCommandDataByType_Reader(string type, IDbTransaction transaction)
		{
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				

				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
 @"SELECT POSCommandDataID, Type, Options, CommandData, FilePath, ApplyDate, DateAdded
      FROM tbPOSCommandData
      WHERE Type=@Type
      ORDER BY ApplyDate DESC
", 
				#endregion
	cn, CommandType.Text, transaction);

			

				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(type)));
				CommandBehavior commandBehavior = transaction == null
					? CommandBehavior.CloseConnection
					: CommandBehavior.Default;
				
    				
				// As in the other readers, the caller must dispose this reader to release an owned
				// connection.
				return new MxDataReader(command.ExecuteReader(commandBehavior));
			}
			catch(Exception ex)
			{
				if (transaction == null)
					DataHelper.CloseConnection(cn);
				if (DataHelper.HandleException(ex)) throw;
			}	
			
			// A null result reaches GetDataByType's using block when HandleException swallows an
			// error. That caller then calls Read on null.
			return null;
			
		}
		#endregion
		#region SelectPOSCommandDataByType_Reader - No Transaction
		/// <summary>
		/// Non-transactional overload, used by GetDataByType.
		/// </summary>
		public static IDataReader SelectPOSCommandDataByType_Reader(string type)
		{

			return SelectPOSCommandDataByType_Reader(type, null);
		}
		#endregion
		#region SelectPOSCommandDataByDate_Reader
		/// <summary>
		/// Selects rows of one Type whose ApplyDate is on or after the given moment, newest first.
		/// DeleteObsoleteData calls it with the same boundary it passes to
		/// DeletePOSCommandDataByDate. Because the comparisons are complementary (&gt;= here, &lt;
		/// there), a row applied exactly at the boundary is selected here and is never deleted.
		/// </summary>
		public static IDataReader SelectPOSCommandDataByDate_Reader(DateTime applyDate, string type, IDbTransaction transaction)
		{
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				

				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
 @"SELECT POSCommandDataID, Type, Options, CommandData, FilePath, ApplyDate, DateAdded
      FROM tbPOSCommandData
      WHERE Type=@Type AND ApplyDate>=@ApplyDate
      ORDER BY ApplyDate DESC
", 
				#endregion
	cn, CommandType.Text, transaction);

			

				command.Parameters.Add( DataHelper.CreateParameter("@ApplyDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(applyDate)));
				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(type)));
				CommandBehavior commandBehavior = transaction == null
					? CommandBehavior.CloseConnection
					: CommandBehavior.Default;
				
    				
				return new MxDataReader(command.ExecuteReader(commandBehavior));
			}
			catch(Exception ex)
			{
				if (transaction == null)
					DataHelper.CloseConnection(cn);
				if (DataHelper.HandleException(ex)) throw;
			}	
			
			return null;
			
		}
		#endregion
		#region SelectPOSCommandDataByDate_Reader - No Transaction
		/// <summary>
		/// Non-transactional overload, used by DeleteObsoleteData, which passes the reader straight
		/// into a POSCommandDataList.
		/// </summary>
		public static IDataReader SelectPOSCommandDataByDate_Reader(DateTime applyDate, string type)
		{

			return SelectPOSCommandDataByDate_Reader(applyDate, type, null);
		}
		#endregion
		#region SelectPOSCommandDataByCommandLikeData_Reader
		/// <summary>
		/// Matches CommandData with LIKE using the caller's string as the pattern. No wildcards are
		/// added here, so a value without % or _ only matches rows whose CommandData equals it.
		/// Characters such as % or _ inside the value act as wildcards. Results are newest first.
		/// </summary>
		public static IDataReader SelectPOSCommandDataByCommandLikeData_Reader(string commandData, IDbTransaction transaction)
		{
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				

				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
 @"SELECT POSCommandDataID, Type, Options, CommandData, FilePath, ApplyDate, DateAdded
            FROM tbPOSCommandData
            WHERE CommandData LIKE @CommandData
            ORDER BY ApplyDate DESC
", 
				#endregion
	cn, CommandType.Text, transaction);

			

				command.Parameters.Add( DataHelper.CreateParameter("@CommandData", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(commandData)));
				CommandBehavior commandBehavior = transaction == null
					? CommandBehavior.CloseConnection
					: CommandBehavior.Default;
				
    				
				return new MxDataReader(command.ExecuteReader(commandBehavior));
			}
			catch(Exception ex)
			{
				if (transaction == null)
					DataHelper.CloseConnection(cn);
				if (DataHelper.HandleException(ex)) throw;
			}	
			
			return null;
			
		}
		#endregion
		#region SelectPOSCommandDataByCommandLikeData_Reader - No Transaction
		/// <summary>
		/// Non-transactional overload, used by GetDataByLikeCommand, which keeps only the first,
		/// newest row.
		/// </summary>
		public static IDataReader SelectPOSCommandDataByCommandLikeData_Reader(string commandData)
		{

			return SelectPOSCommandDataByCommandLikeData_Reader(commandData, null);
		}
		#endregion
		#region DeletePOSCommandDataByDate
		/// <summary>
		/// Removes command data rows of one Type applied strictly before deleteDate. For example,
		/// with a boundary at midnight of some day, a row applied at 23:59 the previous evening is
		/// deleted, while one applied at midnight itself remains.
		/// </summary>
		public static int DeletePOSCommandDataByDate(DateTime deleteDate, string type, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"DELETE FROM tbPOSCommandData
      WHERE Type=@Type AND ApplyDate<@DeleteDate
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@DeleteDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(deleteDate)));
				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(type)));
				// ExecuteNonQuery returns the number of rows deleted. Zero means nothing of that
				// Type was older than the boundary, which is not treated as an error.
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				// The finally block runs on success, on rethrow and on a swallowed exception
				// alike. It closes only an owned connection, while a transaction's connection is
				// left for the caller to commit or roll back.
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			// Reached only when HandleException swallows an error, so the caller sees 0, the same
			// as for a delete that matched no rows.
			return returnValue;
		}
		#endregion
		#region DeletePOSCommandDataByDate - No Transaction
		/// <summary>
		/// Non-transactional overload. DeleteObsoleteData ignores its row count and reports success
		/// from its own earlier select.
		/// </summary>
		public static int DeletePOSCommandDataByDate(DateTime deleteDate, string type)
		{

			return DeletePOSCommandDataByDate(deleteDate, type, null);
		}
		#endregion
		#region SelectPOSCommandSettingByType_Reader
		/// <summary>
		/// Returns settings rows joined to their type and filtered on the type's string, so a
		/// settings row with no matching type row is never returned. The reader exposes the type
		/// string rather than POSCommandTypeID. There is no ORDER BY, so when several settings
		/// share a type, the first row GetSettingsByType reads is not defined by this query.
		/// </summary>
		public static IDataReader SelectPOSCommandSettingByType_Reader(string type, IDbTransaction transaction)
		{
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				

				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
 @"SELECT pcs.POSCommandSettingsID, pct.Type, pcs.Description, pcs.CommandXML
      FROM tbPOSCommandSettings pcs JOIN tbPOSCommandType pct
      ON pcs.POSCommandTypeID=pct.POSCommandTypeID
      AND pct.Type=@Type
", 
				#endregion
	cn, CommandType.Text, transaction);

			

				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(type)));
				CommandBehavior commandBehavior = transaction == null
					? CommandBehavior.CloseConnection
					: CommandBehavior.Default;
				
    				
				return new MxDataReader(command.ExecuteReader(commandBehavior));
			}
			catch(Exception ex)
			{
				if (transaction == null)
					DataHelper.CloseConnection(cn);
				if (DataHelper.HandleException(ex)) throw;
			}	
			
			return null;
			
		}
		#endregion
		#region SelectPOSCommandSettingByType_Reader - No Transaction
		/// <summary>
		/// Non-transactional overload used by GetSettingsByType.
		/// </summary>
		public static IDataReader SelectPOSCommandSettingByType_Reader(string type)
		{

			return SelectPOSCommandSettingByType_Reader(type, null);
		}
		#endregion
		#region InsertPOSCommandType
		/// <summary>
		/// Inserts a command type with a caller-chosen POSCommandTypeID, since the statement
		/// supplies the key column itself. Returns the row count, so InsertType reports 1 as
		/// success.
		/// </summary>
		public static int InsertPOSCommandType(Int16 pOSCommandTypeID, string type, string description, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"INSERT INTO tbPOSCommandType (POSCommandTypeID, Type, Description) VALUES (@POSCommandTypeID, @Type, @Description)
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandTypeID", SqlDbType.SmallInt, DataHelper.ParameterDbValue(pOSCommandTypeID)));
				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(type)));
				command.Parameters.Add( DataHelper.CreateParameter("@Description", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(description)));
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			return returnValue;
		}
		#endregion
		#region InsertPOSCommandType - No Transaction
		/// <summary>
		/// Non-transactional overload. InsertType calls it only after GetTypeByType found no row
		/// with the same Type string.
		/// </summary>
		public static int InsertPOSCommandType( Int16 pOSCommandTypeID, string type, string description)
		{

			return InsertPOSCommandType(pOSCommandTypeID, type, description, null);
		}
		#endregion
		#region InsertPOSCommandSettings
		/// <summary>
		/// Inserts a settings row whose POSCommandSettingsID comes from the caller rather than from
		/// the database. InsertSettings calls it only when GetSettingsByID found no row with that
		/// ID.
		/// </summary>
		public static int InsertPOSCommandSettings(Int32 pOSCommandSettingsID, Int16 pOSCommandTypeID, string description, string commandXML, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"INSERT INTO tbPOSCommandSettings (POSCommandSettingsID, POSCommandTypeID, Description, CommandXML) VALUES (@POSCommandSettingsID, @POSCommandTypeID, @Description, @CommandXML)
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandSettingsID", SqlDbType.Int, DataHelper.ParameterDbValue(pOSCommandSettingsID)));
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandTypeID", SqlDbType.SmallInt, DataHelper.ParameterDbValue(pOSCommandTypeID)));
				command.Parameters.Add( DataHelper.CreateParameter("@Description", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(description)));
				command.Parameters.Add( DataHelper.CreateParameter("@CommandXML", SqlDbType.NVarChar, DataHelper.ParameterDbValue(commandXML)));
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			return returnValue;
		}
		#endregion
		#region InsertPOSCommandSettings - No Transaction
		public static int InsertPOSCommandSettings( Int32 pOSCommandSettingsID, Int16 pOSCommandTypeID, string description, string commandXML)
		{

			return InsertPOSCommandSettings(pOSCommandSettingsID, pOSCommandTypeID, description, commandXML, null);
		}
		#endregion
		#region UpdatePOSCommandSettings
		/// <summary>
		/// Overwrites type ID, description and XML of the settings row with the given ID. It
		/// returns the number of rows changed, so 0 means no row had that ID. InsertSettings turns
		/// that into a false result.
		/// </summary>
		public static int UpdatePOSCommandSettings(Int32 pOSCommandSettingsID, Int16 pOSCommandTypeID, string description, string commandXML, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"Update tbPOSCommandSettings Set 
        [POSCommandTypeID] = @POSCommandTypeID,
        [Description] = @Description,
        [CommandXML] = @CommandXML
 Where 
    POSCommandSettingsID = @POSCommandSettingsID
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandSettingsID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(pOSCommandSettingsID)));
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandTypeID", SqlDbType.SmallInt, 2, DataHelper.ParameterDbValue(pOSCommandTypeID)));
				command.Parameters.Add( DataHelper.CreateParameter("@Description", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(description)));
				command.Parameters.Add( DataHelper.CreateParameter("@CommandXML", SqlDbType.NText, DataHelper.ParameterDbValue(commandXML)));
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			return returnValue;
		}
		#endregion
		#region UpdatePOSCommandSettings - No Transaction
		public static int UpdatePOSCommandSettings(Int32 pOSCommandSettingsID, Int16 pOSCommandTypeID, string description, string commandXML)
		{

			return UpdatePOSCommandSettings(pOSCommandSettingsID, pOSCommandTypeID, description, commandXML, null);
		}
		#endregion
		#region DeletePOSCommandSettings
		/// <summary>
		/// Deletes one settings row by its ID and returns 0 when no row had it.
		/// </summary>
		public static int DeletePOSCommandSettings(Int32 pOSCommandSettingsID, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"Delete from tbPOSCommandSettings  Where 
    POSCommandSettingsID = @POSCommandSettingsID
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandSettingsID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(pOSCommandSettingsID)));
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			return returnValue;
		}
		#endregion
		#region DeletePOSCommandSettings - No Transaction
		public static int DeletePOSCommandSettings(Int32 pOSCommandSettingsID)
		{

			return DeletePOSCommandSettings(pOSCommandSettingsID, null);
		}
		#endregion
		#region SelectPOSCommandSettings_Reader
		/// <summary>
		/// Reads a single settings row by ID, with POSCommandTypeID as a number rather than the
		/// joined type string. InsertSettings uses whether a row comes back to decide between
		/// insert and update.
		/// </summary>
		public static IDataReader SelectPOSCommandSettings_Reader(Int32 pOSCommandSettingsID, IDbTransaction transaction)
		{
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				

				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"Select 
        [POSCommandSettingsID],
        [POSCommandTypeID],
        [Description],
        [CommandXML]
     From tbPOSCommandSettings 
  Where 
    POSCommandSettingsID = @POSCommandSettingsID
", 
				#endregion	
					cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandSettingsID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(pOSCommandSettingsID)));
				CommandBehavior commandBehavior = transaction == null
					? CommandBehavior.CloseConnection
					: CommandBehavior.Default;
					return new MxDataReader(command.ExecuteReader(commandBehavior));
			}
			catch(Exception ex)
			{
				if (transaction == null)
					DataHelper.CloseConnection(cn);
				if (DataHelper.HandleException(ex)) throw;
			}	
			
			return null;
			
		}
		#endregion
		#region SelectPOSCommandSettings_Reader - No Transaction
		public static IDataReader SelectPOSCommandSettings_Reader(Int32 pOSCommandSettingsID)
		{

			return SelectPOSCommandSettings_Reader(pOSCommandSettingsID, null);
		}
		#endregion
		#region UpdatePOSCommandType
		/// <summary>
		/// Rewrites the Type string and description of the row keyed by POSCommandTypeID.
		/// InsertType calls it when a row with the same Type string exists, but the update is
		/// matched on the ID carried by the object, not on that string.
		/// </summary>
		public static int UpdatePOSCommandType(Int16 pOSCommandTypeID, string type, string description, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"Update tbPOSCommandType Set 
        [Type] = @Type,
        [Description] = @Description
 Where 
    POSCommandTypeID = @POSCommandTypeID
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandTypeID", SqlDbType.SmallInt, 2, DataHelper.ParameterDbValue(pOSCommandTypeID)));
				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(type)));
				command.Parameters.Add( DataHelper.CreateParameter("@Description", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(description)));
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			return returnValue;
		}
		#endregion
		#region UpdatePOSCommandType - No Transaction
		public static int UpdatePOSCommandType(Int16 pOSCommandTypeID, string type, string description)
		{

			return UpdatePOSCommandType(pOSCommandTypeID, type, description, null);
		}
		#endregion
		#region DeletePOSCommandType
		/// <summary>
		/// Deletes a type row by ID and returns the count of rows removed.
		/// </summary>
		public static int DeletePOSCommandType(Int16 pOSCommandTypeID, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"Delete from tbPOSCommandType  Where 
    POSCommandTypeID = @POSCommandTypeID
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandTypeID", SqlDbType.SmallInt, 2, DataHelper.ParameterDbValue(pOSCommandTypeID)));
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			return returnValue;
		}
		#endregion
		#region DeletePOSCommandType - No Transaction
		public static int DeletePOSCommandType(Int16 pOSCommandTypeID)
		{

			return DeletePOSCommandType(pOSCommandTypeID, null);
		}
		#endregion
		#region InsertPOSCommandData
		/// <summary>
		/// Inserts a command data row and reports the key the database assigned through
		/// pOSCommandDataID. The key column is left out of the column list. The SQL gets the
		/// fragment from DataHelper.GetIdentity appended, and after execution GetIdentityValue
		/// reads the key back from the parameter of the same name.
		/// </summary>
		public static int InsertPOSCommandData(out int pOSCommandDataID, string type, string options, string commandData, string filePath, DateTime applyDate, DateTime dateAdded, IDbTransaction transaction)
		{
			int returnValue = 0;
			// An out parameter must be assigned on every path, including a swallowed exception. So
			// it starts at 0, and InsertData reads 0 as a failed insert.
			pOSCommandDataID =0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"Insert into tbPOSCommandData (
    [Type],
    [Options],
    [CommandData],
    [FilePath],
    [ApplyDate],
    [DateAdded]
) Values (
    @Type,
    @Options,
    @CommandData,
    @FilePath,
    @ApplyDate,
    @DateAdded)
" + DataHelper.GetIdentity("@POSCommandDataID"), 
				#endregion	
				cn, CommandType.Text, transaction);

			
				// This parameter is added with its starting value 0 and the extra true argument.
				// Its name must match the one given to GetIdentity and GetIdentityValue, or the
				// new key cannot be read back.
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandDataID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(pOSCommandDataID), true));
				command.Parameters.Add( DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(type)));
				command.Parameters.Add( DataHelper.CreateParameter("@Options", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(options)));
				command.Parameters.Add( DataHelper.CreateParameter("@CommandData", SqlDbType.NText, DataHelper.ParameterDbValue(commandData)));
				command.Parameters.Add( DataHelper.CreateParameter("@FilePath", SqlDbType.NVarChar, 256, DataHelper.ParameterDbValue(filePath)));
				command.Parameters.Add( DataHelper.CreateParameter("@ApplyDate", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(applyDate)));
				command.Parameters.Add( DataHelper.CreateParameter("@DateAdded", SqlDbType.DateTime, 8, DataHelper.ParameterDbValue(dateAdded)));
				returnValue = command.ExecuteNonQuery();

				// The key is read after ExecuteNonQuery and before the command is disposed, while
				// the parameter collection still holds the value set by the statement.
				pOSCommandDataID = DataHelper.GetIdentityValue<Int32>(command, "@POSCommandDataID");
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			// On a swallowed error this returns 0, and pOSCommandDataID keeps the 0 assigned at
			// the start.
			return returnValue;
		}
		#endregion
		#region InsertPOSCommandData - No Transaction
		/// <summary>
		/// Non-transactional overload used by InsertData, which copies the returned key onto the
		/// business object only when it is greater than 0.
		/// </summary>
		public static int InsertPOSCommandData(out int pOSCommandDataID , string type, string options, string commandData, string filePath, DateTime applyDate, DateTime dateAdded)
		{

			return InsertPOSCommandData(out pOSCommandDataID, type, options, commandData, filePath, applyDate, dateAdded, null);
		}
		#endregion
		#region DeletePOSCommandData
		/// <summary>
		/// Deletes one command data row by its identity key and returns 0 if that key no longer
		/// exists.
		/// </summary>
		public static int DeletePOSCommandData(Int32 pOSCommandDataID, IDbTransaction transaction)
		{
			int returnValue = 0;
			IDbConnection cn = null;	
			
			try
			{
				if (transaction == null)
				{
					cn = DataHelper.CreateDbConnection();
					cn.Open();

				}
				else
				{
					cn = transaction.Connection;
				}
				
				
				IDbCommand command = DataHelper.CreateCommand(
				#region SQL
@"Delete from tbPOSCommandData  Where 
    POSCommandDataID = @POSCommandDataID
", 
				#endregion	
				cn, CommandType.Text, transaction);

			
				command.Parameters.Add( DataHelper.CreateParameter("@POSCommandDataID", SqlDbType.Int, 4, DataHelper.ParameterDbValue(pOSCommandDataID)));
				returnValue = command.ExecuteNonQuery();
				command.Dispose();
				
				return returnValue;
			}	
			catch(Exception ex)
			{
				if (DataHelper.HandleException(ex)) throw;
			}
			finally
			{
				
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}
			}
			
			return returnValue;
		}
		#endregion
		#region DeletePOSCommandData - No Transaction
		/// <summary>
		/// Non-transactional overload, running the delete on a connection opened and closed for
		/// this call alone.
		/// </summary>
		public static int DeletePOSCommandData(Int32 pOSCommandDataID)
		{

			return DeletePOSCommandData(pOSCommandDataID, null);
		}
		#endregion











		}
}
