/*
 * Reads and writes the tbStoreInfo table through plain SQL text commands. Every operation has an
 * overload without a transaction that passes null. With null, the method opens its own connection
 * and closes it when done, or, for the reader, leaves it to be closed along with the reader. With
 * a transaction, it runs on that transaction's connection and leaves the connection open for the
 * caller. Exceptions go to DataHelper.HandleException, which decides whether to rethrow; when it
 * does not, the method returns its default of null, 0 or an empty string.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;

namespace Brinofen.Data.LiveLink
{
    public class StoreInfo
    {
        /// <summary>
        /// Returns a reader over every row of tbStoreInfo, and the caller must close it. Closing
        /// the reader also releases the connection when no transaction was given.
        /// </summary>
        public static IDataReader GetEntityId_Reader( SqlTransaction transaction)
        {
            SqlConnection cn = null;			
			
			try
            {
				// A null transaction means this method owns the connection; otherwise the
				// transaction's connection is borrowed and must stay open.
				if (transaction == null)
                {
					cn = DataHelper.CreateSqlConnection();
                    cn.Open();
                }
                else
                {
					cn = transaction.Connection;
                }
				
				// The nolock hint lets the read see rows that other transactions have not yet
				// committed.
				SqlCommand cmd = DataHelper.CreateCommand("      Select StoreID, RegisterID, UniqueIDCount, LastDate, LastTransaction, LastAwake from tbStoreInfo with (nolock)    ", cn, CommandType.Text, transaction);
                
				// With CloseConnection, disposing the reader closes the connection this method
				// opened, so the connection stays alive until the caller is done reading.
				CommandBehavior commandBehavior = CommandBehavior.CloseConnection;

                if (transaction != null)
                {
                    // The connection belongs to the transaction here, so closing the reader must
                    // not close it.
                    commandBehavior = CommandBehavior.Default;
                    cmd.Transaction = transaction;
                }				

				return   new MxDataReader( cmd.ExecuteReader(commandBehavior));
            }
            catch(Exception ex)
            {
				// A connection this method opened is not yet owned by any reader, so close it here.
				if (transaction == null)
				{
					DataHelper.CloseConnection(cn);
				}

				if (DataHelper.HandleException(ex)){
				    throw;
				}
            }
			
			// Reached only when HandleException chose not to rethrow, so callers must handle a
			// null reader.
			return null;
        }

        public static IDataReader GetEntityId_Reader()
        {
            return GetEntityId_Reader(null);
        }

        /// <summary>
        /// Has no WHERE clause, so it sets Status on every row of tbStoreInfo and returns how many
        /// rows changed.
        /// </summary>
        public static int UpdateStatus(byte status,  SqlTransaction transaction)
        {
            int rowsAffected = 0;
            SqlConnection cn = null;

			try{
				if (transaction == null)
                {
                    cn = DataHelper.CreateSqlConnection();
                    cn.Open();
                }
                else
                {
                    cn = transaction.Connection;
                }
				
                SqlCommand cmd = DataHelper.CreateCommand("      update tbStoreInfo set Status=@Status    ", cn, CommandType.Text, transaction);
				
		// The byte is widened to short before conversion; for example, status 3 is sent as TinyInt
		// 3.
		cmd.Parameters.Add(new SqlParameter("@Status", System.Data.SqlDbType.TinyInt)).Value = DataHelper.ParameterDbValue((short)status);
			    				
                rowsAffected = cmd.ExecuteNonQuery();
			}
            catch(Exception ex)
            {
				if (DataHelper.HandleException(ex)){
				    throw;
				}
            }
            finally
            {
                // Only a connection this method opened is closed; a transaction's connection stays
                // usable for the caller's further commands.
                if (transaction == null)
                {
                    DataHelper.CloseConnection(cn);
                }
            }

			return rowsAffected;
        }

        public static int UpdateStatus(byte status)
        {
            return UpdateStatus(status, null);
        }

        public static string GetLastDateStoreInfo_Scalar( SqlTransaction transaction)
        {
            // Stays empty when the column is NULL or when an exception is swallowed.
            string retVal = "";
			
			SqlConnection cn = null;			
			
			try
            {
				if (transaction == null)
                {
					cn = DataHelper.CreateSqlConnection();
                    cn.Open();
                }
                else
                {
					cn = transaction.Connection;
                }
				
				SqlCommand cmd = DataHelper.CreateCommand("      Select top 1       [LastDate]      From tbStoreInfo With (NoLock)    ", cn, CommandType.Text, transaction);

                object o = cmd.ExecuteScalar();
                
				// DBNull becomes an empty string, but an empty table makes ExecuteScalar return
				// null, so the method then returns null rather than "".
				retVal = (o==DBNull.Value)? "":(string)o;
            }

			catch(Exception ex)
            {
				if (DataHelper.HandleException(ex)){
				    throw;
				}
            }

            finally
            {
				if (transaction == null)
                {
					DataHelper.CloseConnection(cn);
                }
            }
			
			return retVal;
        }

        public static string GetLastDateStoreInfo_Scalar()
        {
            return GetLastDateStoreInfo_Scalar(null);
        }

        /// <summary>
        /// Like UpdateStatus, this writes LastDate into every row of the table and returns the
        /// affected row count.
        /// </summary>
        public static int UpdateLastDateStoreInfo(string lastDate,  SqlTransaction transaction)
        {
            int rowsAffected = 0;
            SqlConnection cn = null;

			try{
				if (transaction == null)
                {
                    cn = DataHelper.CreateSqlConnection();
                    cn.Open();
                }
                else
                {
                    cn = transaction.Connection;
                }
				
                SqlCommand cmd = DataHelper.CreateCommand("      update tbStoreInfo      set [LastDate] = @LastDate    ", cn, CommandType.Text, transaction);
				
		// Values longer than the declared 40 characters do not fit this parameter's size.
		cmd.Parameters.Add(new SqlParameter("@LastDate", System.Data.SqlDbType.NVarChar, 40)).Value = DataHelper.ParameterDbValue(lastDate);
			    				
                rowsAffected = cmd.ExecuteNonQuery();
			}
            catch(Exception ex)
            {
				if (DataHelper.HandleException(ex)){
				    throw;
				}
            }
            finally
            {
                if (transaction == null)
                {
                    DataHelper.CloseConnection(cn);
                }
            }

			return rowsAffected;
        }

        public static int UpdateLastDateStoreInfo(string lastDate)
        {
            return UpdateLastDateStoreInfo(lastDate, null);
        }

        /// <summary>
        /// Adds one row and returns the affected count, normally 1, or 0 when an exception is
        /// swallowed.
        /// </summary>
        public static int InsertStoreInfo(short? storeID, short? registerID, long? uniqueIDCount, string lastDate, long? lastTransaction,  SqlTransaction transaction)
        {
            int rowsAffected = 0;
            SqlConnection cn = null;

			try{
				if (transaction == null)
                {
                    cn = DataHelper.CreateSqlConnection();
                    cn.Open();
                }
                else
                {
                    cn = transaction.Connection;
                }
				
                // Status and LastAwake are not listed, so the new row gets the table's defaults
                // for those columns.
                SqlCommand cmd = DataHelper.CreateCommand("Insert into [dbo].[tbStoreInfo] (    StoreID,    RegisterID,    UniqueIDCount,    LastDate,    LastTransaction) Values (    @StoreID,    @RegisterID,    @UniqueIDCount,    @LastDate,    @LastTransaction) ", cn, CommandType.Text, transaction);
				
                cmd.Parameters.Add(new SqlParameter("@StoreID", System.Data.SqlDbType.SmallInt, 2)).Value = DataHelper.ParameterDbValue(storeID);
                cmd.Parameters.Add(new SqlParameter("@RegisterID", System.Data.SqlDbType.SmallInt, 2)).Value = DataHelper.ParameterDbValue(registerID);
                cmd.Parameters.Add(new SqlParameter("@UniqueIDCount", System.Data.SqlDbType.BigInt, 8)).Value = DataHelper.ParameterDbValue(uniqueIDCount);
                cmd.Parameters.Add(new SqlParameter("@LastDate", System.Data.SqlDbType.VarChar, 20)).Value = DataHelper.ParameterDbValue(lastDate);
                cmd.Parameters.Add(new SqlParameter("@LastTransaction", System.Data.SqlDbType.BigInt, 8)).Value = DataHelper.ParameterDbValue(lastTransaction);
			    				
                rowsAffected = cmd.ExecuteNonQuery();
			}
            catch(Exception ex)
            {
				if (DataHelper.HandleException(ex)){
				    throw;
				}
            }
            finally
            {
                if (transaction == null)
                {
                    DataHelper.CloseConnection(cn);
                }
            }

			return rowsAffected;
        }

        /// <summary>
        /// Runs the insert on a connection of its own, which is closed before it returns.
        /// </summary>
        public static int InsertStoreInfo(short? storeID, short? registerID, long? uniqueIDCount, string lastDate, long? lastTransaction)
        {
            return InsertStoreInfo(storeID, registerID, uniqueIDCount, lastDate, lastTransaction, null);
        }
    }
}
