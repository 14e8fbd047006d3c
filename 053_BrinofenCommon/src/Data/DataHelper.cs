using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Globalization;
using System.Linq;
using System.Xml;
using Brinofen.Common.Exceptions;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Newtonsoft.Json.Linq;
using NHibernate;
using Brinofen.Configuration;
using MxConstants = RENVATEC.Utilities.MxConstants;
using MxDataException = RENVATEC.Utilities.MxDataException;

namespace Brinofen.Common.Data
{
    /// <summary>
    /// Static helpers for SQL Server access; all state is held in static fields, so the cached type
    /// flags below are shared by every caller in the process.
    /// </summary>
    public class DataHelper
    {

        #region Basic Data Functions

        /// <summary>
        /// SQL Server numbers RAISERROR messages from 50000 upward; HandleException only treats
        /// numbers strictly above this as procedure-raised errors, so 50000 itself falls through to
        /// the other checks.
        /// </summary>
        private const int UserError = 50000;

        /// <summary>
        /// Null means not yet probed; filled on first read of IsDatabaseDoubleByte and then kept
        /// for the life of the process.
        /// </summary>
        private static bool? _isDatabaseDoubleByte;
        /// <summary>
        /// The three cached SqlDbType values are derived from IsDatabaseDoubleByte once and never
        /// reset, so changing the flag later has no effect on them.
        /// </summary>
        private static SqlDbType? _sqlVarCharType;
        private static SqlDbType? _sqlCharType;
        private static SqlDbType? _sqlTextType;

        #region NHibernate Helper Functions

        /// <summary>
        /// Clears the current NHibernate session if one exists
        /// </summary>
        public static void ClearCurrentNHibernateSession()
        {
            // Callers rely on the resolved session being null when none is registered; both
            // helpers then do nothing.
            var session = IocContainer.Resolve<ISession>();
            if (session != null)
            {
                session.Clear();
            }
        }

        /// <summary>
        /// Flushes the current NHibernate session if one exists
        /// </summary>
        public static void FlushCurrentNHibernateSession()
        {
            var session = IocContainer.Resolve<ISession>();
            if (session != null)
            {
                session.Flush();
            }
        }

        #endregion

        /// <summary>
        /// Kept so that existing callers still compile; the body does nothing and the connection
        /// string is ignored.
        /// </summary>
        [Obsolete("Do not use this, use the targetConnection attribute")]
        public static void SetConnection(string connectionString)
        {
        }

        /// <summary>
        /// Sets up a connection object
        /// </summary>
        /// <returns>A connection object</returns>
        public static SqlConnection CreateSqlConnection()
        {
            return CreateSqlConnection(MxAppSettings.ConnectionString);
        }
        /// <summary>
        /// Sets up a connection object
        /// </summary>
        /// <returns>A connection object</returns>
        public static SqlConnection CreateSqlConnection(string connectionString)
        {
            return new SqlConnection(connectionString);
        }


        public static IDbConnection CreateDbConnection(string connectionString)
        {
            return CreateSqlConnection(connectionString);
        }
        public static IDbConnection CreateDbConnection()
        {
            return CreateDbConnection(MxAppSettings.ConnectionString);
        }

        public static IDbTransaction CreateConnectionHolder()
        {
            return CreateConnectionHolder(MxAppSettings.ConnectionString);
        }
        /// <summary>
        /// The returned holder owns an already-open connection; the caller must close or dispose
        /// it, since nothing here does.
        /// </summary>
        public static IDbTransaction CreateConnectionHolder(string connectionString)
        {
            var connection = new ConnectionHolder();
            connection.Connection = CreateDbConnection(connectionString);
            connection.Connection.Open();
            return connection;
        }



        /// <summary>
        /// Method to create a sql command object
        /// </summary>
        /// <param name="sprocName">Name of the stored procedure</param>
        /// <param name="connection">The connection associated with the command</param>
        /// <param name="commandType">Type of command - stored procedure?  Table?  etc.</param>
        /// <returns></returns>
        public static SqlCommand CreateCommand(string sprocName, SqlConnection connection, CommandType commandType, SqlTransaction transaction)
        {
            return CreateCommand(sprocName, connection, commandType, transaction, 0);
        }

        /// <summary>
        /// Method to create a sql command object
        /// </summary>
        /// <param name="sprocName">Name of the stored procedure</param>
        /// <param name="connection">The connection associated with the command</param>
        /// <param name="commandType">Type of command - stored procedure?  Table?  etc.</param>
        /// <param name="timeout">Timeout in minutes, zero for the default of 20 minutes</param>
        /// <returns></returns>
        public static SqlCommand CreateCommand(string sprocName, SqlConnection connection, CommandType commandType, SqlTransaction transaction, int timeout)
        {
            //create a command object
            SqlCommand dbCommand = new SqlCommand(sprocName, connection, transaction);
            //set the timeout so it doesn't take forever
            SetTimeout(dbCommand, timeout);
            dbCommand.CommandType = commandType;

            return dbCommand;
        }

        /// <summary>
        /// Timeout is in minutes and converted to seconds, e.g. 3 gives 180; zero means 20 minutes
        /// (1200 seconds), never the provider default. Negative values pass through and make the
        /// setter throw.
        /// </summary>
        private static void SetTimeout(IDbCommand command, int timeout)
        {
            // convert timeout from minutes to seconds, if timeout is not zero
            if (timeout != 0)
            {
                command.CommandTimeout = timeout * 60;
            }
            else
            {
                // use default setting of 20 minutes
                command.CommandTimeout = 20 * 60;
            }
        }


        /// <summary>
        /// Throws InvalidCastException unless the connection and transaction are SqlConnection and
        /// SqlTransaction (a null transaction is allowed).
        /// </summary>
        public static IDbCommand CreateCommand(string sprocName, IDbConnection connection, CommandType commandType, IDbTransaction transaction, int timeout)
        {
            var command = new SqlCommand(sprocName, (SqlConnection)connection, (SqlTransaction)transaction);
            SetTimeout(command, timeout);
            command.CommandType = commandType;
            return command;
        }



        public static IDbCommand CreateCommand(string p, IDbConnection connection, CommandType commandType, IDbTransaction transaction)
        {
            return CreateCommand(p, connection, commandType, transaction, 0);
        }

        /// <summary>
        /// Creates a parameter for a command object, takes the parameter name and type
        /// and worries nt about size or whether it's and output type, for the default case where it is not
        /// an output type parameter
        /// </summary>
        /// <param name="parameterName">Name of the Parameter that needs to be created</param>
        /// <param name="dbType">Type of the Parameter</param>
        /// <returns></returns>
        public static IDbDataParameter CreateParameter(string parameterName, SqlDbType dbType, object value)
        {
            return CreateParameter(parameterName, dbType, null, value, false, null);
        }



        /// <summary>
        /// Creates a parameter for a command object, takes the parameter name,type, and size
        /// and doesn't worry abou whether it's and output type, for the default case where it is not
        /// an output type parameter
        /// </summary>
        /// <param name="parameterName">Name of the Parameter that needs to be created</param>
        /// <param name="dbType">Type of the Parameter that needs to be created</param>
        /// <param name="size">The size of the Parameter that needs to be created</param>
        /// <returns></returns>
        public static IDbDataParameter CreateParameter(string parameterName, SqlDbType dbType, int? size, object value)
        {

            return CreateParameter(parameterName, dbType, size, value, false, null);
        }

        public static IDbDataParameter CreateParameter(string parameterName, SqlDbType dbType, object value, string typeName)
        {
            return CreateParameter(parameterName, dbType, null, value, false, typeName);
        }

        /// <summary>
        /// Creates a parameter for a command object, takes the parameter name,type, size, and whether this is
        /// an output parameter
        /// </summary>
        /// <param name="parameterName">Name of the Parameter that needs to be created</param>
        /// <param name="dbType">Type of the Parameter that needs to be created</param>
        /// <param name="size">The size of the Parameter that needs to be created</param>
        /// <param name="isOutput">Specify whether the parameter being created is an output</param>
        /// <returns></returns>
        public static IDbDataParameter CreateParameter(string parameterName, SqlDbType dbType, int? size, object value, bool isOutput)
        {
            return CreateParameter(parameterName, dbType, size, value, isOutput, null);
        }

        public static IDbDataParameter CreateParameter(string parameterName, SqlDbType dbType, object value, bool isOutput)
        {
            return CreateParameter(parameterName, dbType, null, value, isOutput, null);
        }

        /// <summary>
        /// Creates a parameter for a command object, takes the parameter name,type, size, and whether this is
        /// an output parameter
        /// </summary>
        /// <param name="parameterName">Name of the Parameter that needs to be created</param>
        /// <param name="dbType">Type of the Parameter that needs to be created</param>
        /// <param name="size">The size of the Parameter that needs to be created</param>
        /// <param name="isOutput">Specify whether the parameter being created is an output</param>
        /// <returns></returns>
        public static IDbDataParameter CreateParameter(string parameterName, SqlDbType dbType, int? size, object value, bool isOutput, string typeName)
        {
            // A null size leaves the provider to infer the size from the value; for output string
            // parameters this usually needs a size to return the full value.
            SqlParameter parameter;

            // check to see if the 'size' parameter was provided
            if (size != null)
            {
                // create an IDbDataparameter using the specified name, type, and size  - sprocs still require the old
                // ado parameter object
                parameter = new SqlParameter(parameterName, dbType, (int)size);
            }
            else
            {
                //otherwise create a generic one
                parameter = new SqlParameter(parameterName, dbType);
            }

            //set the value that should be passed into the parameter
            parameter.Value = value;

            // if this is an output parameter -> need to specify 'out' direction so we can
            // retrieve it from the data command once the sproc has been executed
            if (isOutput == true)
            {
                parameter.Direction = ParameterDirection.Output;
            }

            // TypeName is only needed for table-valued parameters; an empty name is treated the
            // same as none.
            if (!String.IsNullOrEmpty(typeName))
                parameter.TypeName = typeName;

            return parameter;
        }




        /// <summary>
        /// Null is mapped to DBNull so the parameter is sent as SQL NULL; the type is inferred from
        /// the value.
        /// </summary>
        public static IDbDataParameter CreateParameter(string parameterName, object value)
        {
            return new SqlParameter(parameterName, value ?? DBNull.Value);

        }


        /// <summary>
        /// Returns the text that will identify the identity parameter that was created when inserting 
        /// into the database table
        /// NOTE: This requires that the underlying db table have an identity field, and that the field is passed into the 
        /// insert/update sproc that you are using to create the record
        /// </summary>
        /// <param name="parameterName">The name of the parameter that represents the identity</param>
        /// <returns>Sql text to retrieve the identity</returns>

        public static string GetIdentity(string parameterName)
        {
            // Example: GetIdentity("@Id") gives "    Select @Id = Scope_Identity()", meant to be
            // appended to insert text so the new key lands in that output parameter.
            return string.Format("    Select {0} = Scope_Identity()", parameterName);
        }

        /// <summary>
        /// Closes the database connection
        /// </summary>
        public static void CloseConnection(IDbConnection connection)
        {

            // Only an open connection is closed; null or already closed connections are ignored,
            // so calling this twice is harmless.
            if (connection != null && connection.State == ConnectionState.Open)
            {
                connection.Close();
            }

        }

        #endregion

        #region Bulk Copy

        public static void BulkInsert(IDataReader reader, string tableName, Dictionary<string, string> columnMappings, SqlTransaction transaction)
        {
            BulkInsert(reader, tableName, columnMappings, transaction, MxAppSettings.ConnectionString);
        }

        public static void BulkInsert(IDataReader reader, string tableName, Dictionary<string, string> columnMappings, SqlTransaction transaction, string connectionString)
        {
            SqlConnection connection = null;
            try
            {
                // Without a transaction the method opens and later closes its own connection; with
                // one it borrows the transaction's connection and leaves it open for the caller.
                if (transaction == null)
                {
                    connection = DataHelper.CreateSqlConnection(connectionString);
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection, SqlBulkCopyOptions.Default, transaction))
                {
                    if (columnMappings != null)
                    {
                        foreach (var columnMap in columnMappings)
                        {
                            // Mappings are source column to destination column; without any,
                            // columns are matched by ordinal.
                            bulkCopy.ColumnMappings.Add(columnMap.Key, columnMap.Value);
                        }
                    }

                    bulkCopy.DestinationTableName = tableName;
                    bulkCopy.WriteToServer(reader);
                }
            }
            catch (Exception ex)
            {
                // Some errors are rethrown as typed exceptions from HandleException itself;
                // otherwise the original is rethrown only when the policy asks for it, and is
                // swallowed when it does not.
                if (HandleException(ex))
                {
                    throw;
                }
            }
            finally
            {
                // Must mirror the open above, so a borrowed transaction connection is never closed
                // here.
                if (transaction == null)
                {
                    DataHelper.CloseConnection(connection);
                }
            }
        }
        #endregion



        /// <summary>
        /// Given a command object, populate the dataset specified
        /// </summary>
        /// <param name="ds">dataset to fill</param>
        /// <param name="command">command object that has the query and connection</param>
        /// <param name="sTableName">table name to populate within the dataset</param>
        public static void FillDataset(ref DataSet ds, IDbCommand command, string sTableName)
        {
            FillDataset(ref ds, command, sTableName, false);
        }

        /// <summary>
        /// Given a command object, populate the dataset specified
        /// </summary>
        /// <param name="ds">dataset to fill</param>
        /// <param name="command">command object that has the query and connection</param>
        /// <param name="sTableName">table name to populate within the dataset</param>
        /// <param name="fillPrimaryKey">boolean to fill the primary key of tables</param>
        public static void FillDataset(ref DataSet ds, IDbCommand command, string sTableName, bool fillPrimaryKey)
        {
            // Notice that we are not disposing of the adapter object here!! 
            SqlDataAdapter adapter = new SqlDataAdapter((SqlCommand)command);
            if (ds == null)
            {
                ds = new DataSet();
            }
            // AddWithKey also loads primary key information, which costs an extra schema lookup
            // but lets rows be found and merged by key.
            if (fillPrimaryKey == true)
            {
                adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            }
            else
            {
                adapter.MissingSchemaAction = MissingSchemaAction.Add;
            }
            adapter.Fill(ds, sTableName);
        }

        /// <summary>
        /// Handles the exception by checking to see if a policy exists for
        /// the error number, and the invokes it
        /// </summary>
        /// <param name="exception">Exception that has been generated</param>
        /// <returns>Flag to determine whether we rethrow the exception</returns>
        public static bool HandleException(Exception exception)
        {
            // cast to an sql exception to examine the error number
            SqlException sqlException = exception as SqlException;

            bool rethrow = ExceptionPolicy.HandleException(exception, "Data Policy");

            if (sqlException != null)
            {
                // The error number generated from RAISEERROR in SPROCS are numbers 
                // greater than 50000, we need to throw MxDataExceptions for these because
                // they mean that there was a problem handled within the stored procedure
                if (sqlException.Number > UserError)
                {
                    MxDataException.ErrorType type = MxDataException.ErrorType.Unknown;
                    if (Enum.IsDefined(typeof(MxDataException.ErrorType), sqlException.Number))
                    {
                        type = (MxDataException.ErrorType)sqlException.Number;
                    }

                    throw new MxDataException(sqlException.Message, type, sqlException);
                }
                else if (sqlException.Number == 547)
                {
                    // there was a constraint that caused the exception
                    throw new MxConstraintException(sqlException.Message, sqlException);
                }
                else if (sqlException.Number == 2601 || sqlException.Number == 2627)
                {
                    // if error 2601 or 2627, then we're talking about a 
                    // duplicate unique index (MxUniqueIndexException), this allowing subsystems to handle this, 
                    // rather than making assumptions
                    throw new MxUniqueIndexException(sqlException.Message, sqlException);
                }

            }

            return rethrow;
        }


        /// <summary>
        /// Given a string - return null if it the string itself is null
        /// </summary>
        /// <param name="parameter">the string that needs to be tested</param>
        /// <returns>A db null object if the string needs to be converted to null</returns>
        public static object ParameterDbValue(string parameter)
        {
            if (parameter == null)
            {
                return DBNull.Value;
            }
            return parameter;
        }
        /// <summary>
        /// Given an int - return null if it the int itself is int.MinValue
        /// </summary>
        /// <param name="parameter">the int that needs to be tested</param>
        /// <returns>A db null object if the int needs to be converted to null</returns>
        public static object ParameterDbValue(int parameter)
        {

            // int.MinValue acts as the null marker for non-nullable ints, so that value can never
            // be stored as a real number through this overload. The same rule holds for the long,
            // Int16, double, decimal and date overloads.
            if (parameter == int.MinValue)
            {
                return DBNull.Value;
            }
            return parameter;
        }

        /// <summary>
        /// Given an long - return null if it the long itself is long.MinValue
        /// </summary>
        /// <param name="parameter">the long that needs to be tested</param>
        /// <returns>A db null object if the long needs to be converted to null</returns>
        public static object ParameterDbValue(long parameter)
        {
            if (parameter == long.MinValue)
            {
                return DBNull.Value;
            }
            return parameter;
        }

        /// <summary>
        /// Given an int - return null if it the int itself is -32768
        /// </summary>
        /// <param name="parameter">the int that needs to be tested</param>
        /// <returns>A db null object if the int needs to be converted to null</returns>
        public static object ParameterDbValue(Int16 parameter)
        {

            if (parameter == Int16.MinValue)
            {
                return DBNull.Value;
            }
            return parameter;
        }

        /// <summary>
        /// Given a byte - return the byte itself
        /// </summary>
        /// <param name="parameter">the byte that needs to be passed</param>
        /// <returns>The byte value</returns>
        public static object ParameterDbValue(byte parameter)
        {
            return parameter;
        }

        /// <summary>
        /// Given a date time - return null if it the date time itself is the null date constant
        /// </summary>
        /// <param name="parameter">the date time that needs to be tested</param>
        /// <returns>A db null object if the date time needs to be converted to null</returns>
        public static object ParameterDbValue(DateTime parameter)
        {
            if (parameter == MxConstants.DATE_NULL)
            {
                return DBNull.Value;
            }
            return parameter;
        }

        /// <summary>
        /// Given a double - return null if it the double itself is -1.79769313486232E+308
        /// </summary>
        /// <param name="parameter">the double that needs to be tested</param>
        /// <returns>A db null object if the double needs to be converted to null</returns>
        public static object ParameterDbValue(double parameter)
        {
            if (parameter == double.MinValue)
            {
                return DBNull.Value;
            }
            return parameter;
        }

        /// <summary>
        /// Given a decimal - return DBNull.Value if it the decimal itself is -79228162514264337593543950335
        /// </summary>
        /// <param name="parameter">the decimal that needs to be tested</param>
        /// <returns>A db null object if the decimal needs to be converted to null</returns>
        public static object ParameterDbValue(decimal parameter)
        {
            if (parameter == decimal.MinValue)
            {
                return DBNull.Value;
            }
            return parameter;
        }

        /// <summary>
        /// Returns the bool unchanged; no value of a bool is treated as null.
        /// </summary>
        public static bool ParameterDbValue(bool parameter)
        {
            return parameter;
        }

        /// <summary>
        /// Given a nullable long - return null if it has no value
        /// </summary>
        /// <param name="parameter">the long that needs to be tested</param>
        /// <returns>A db null object if the long needs to be converted to null</returns>
        public static object ParameterDbValue(long? parameter)
        {
            if (parameter.HasValue)
            {
                // A value that equals the MinValue marker still becomes DBNull, as in the
                // non-nullable overload.
                return ParameterDbValue(parameter.Value);
            }
            return DBNull.Value;
        }
        /// <summary>
        /// Given a nullable int - return null if it has no value
        /// </summary>
        /// <param name="parameter">the int that needs to be tested</param>
        /// <returns>A db null object if the int needs to be converted to null</returns>
        public static object ParameterDbValue(int? parameter)
        {
            if (parameter.HasValue)
            {
                return ParameterDbValue(parameter.Value);
            }
            return DBNull.Value;
        }

        /// <summary>
        /// Given a nullable byte - return null if it has no value
        /// </summary>
        /// <param name="parameter">the byte that needs to be tested</param>
        /// <returns>A db null object if the byte needs to be converted to null</returns>
        public static object ParameterDbValue(byte? parameter)
        {
            if (parameter.HasValue)
                return parameter.Value;
            return DBNull.Value;
        }

        /// <summary>
        /// Given a nullable Int16 - return null if it has no value
        /// </summary>
        /// <param name="parameter">the Int16 that needs to be tested</param>
        /// <returns>A db null object if the Int16 needs to be converted to null</returns>
        public static object ParameterDbValue(Int16? parameter)
        {
            if (parameter.HasValue)
            {
                return ParameterDbValue(parameter.Value);
            }
            return DBNull.Value;
        }

        /// <summary>
        /// Given a nullable date time - return null if it has no value
        /// </summary>
        /// <param name="parameter">the date time that needs to be tested</param>
        /// <returns>A db null object if the date time needs to be converted to null</returns>
        public static object ParameterDbValue(DateTime? parameter)
        {
            if (parameter.HasValue)
            {
                return ParameterDbValue(parameter.Value);
            }
            return DBNull.Value;
        }

        /// <summary>
        /// Given a nullable double - return null if it has no value
        /// </summary>
        /// <param name="parameter">the double that needs to be tested</param>
        /// <returns>A db null object if the double needs to be converted to null</returns>
        public static object ParameterDbValue(double? parameter)
        {
            if (parameter.HasValue)
            {
                return ParameterDbValue(parameter.Value);
            }
            return DBNull.Value;
        }
        /// <summary>
        /// Given a nullable decimal - return null if it has no value
        /// </summary>
        /// <param name="parameter">the decimal that needs to be tested</param>
        /// <returns>A db null object if the decimal needs to be converted to null</returns>
        public static object ParameterDbValue(decimal? parameter)
        {
            if (parameter.HasValue)
            {
                return ParameterDbValue(parameter.Value);
            }
            return DBNull.Value;
        }

        /// <summary>
        /// Unlike the other overloads, a null table gives null rather than DBNull.
        /// </summary>
        public static object ParameterDbValue(DataTable parameter)
        {
            if (parameter == null)
            {
                return null;
            }
            return parameter;
        }

        public static object ParameterDbValue(object parameter)
        {
            if (parameter == null)
            {
                return DBNull.Value;
            }
            return parameter;
        }

        /// <summary>
        /// Coverts the parameter actual value into a type based value
        /// </summary>
        /// <typeparam name="T">The type we want to convert it too</typeparam>
        /// <param name="parameter">the parameter in question</param>
        /// <returns>typed and casted type</returns>
        public static T GetOutputValue<T>(IDbDataParameter parameter)
        {
            // A plain unboxing cast: a DBNull value or a different boxed type throws
            // InvalidCastException, e.g. reading an int value as long.
            return (T)((SqlParameter)parameter).Value;
        }

        /// <summary>
        /// Given a command object and the parameter name for an identity, get the parameter value
        /// coerce it into the right type in the method call
        /// </summary>
        /// <typeparam name="T">The type we want to cast the identity value too</typeparam>
        /// <param name="command">The command object that contains the parameter (named param) with 
        /// the identity</param>
        /// <param name="parameterName">Parameter name associated with the identity parameter in the db
        /// table that is being used</param>
        /// <returns>Coerced identity value from the database</returns>
        public static T GetIdentityValue<T>(IDbCommand command, string parameterName)
        {
            return (T)((SqlParameter)command.Parameters[parameterName]).Value;
        }

        /// <summary>
        /// Given a db value - returns the object as a specific type
        /// </summary>
        /// <typeparam name="T">The type that we want to cast it too</typeparam>
        /// <param name="p">The object representing the value</param>
        /// <returns>The cast output value</returns>
        public static T OutputValue<T>(object p)
        {
            return (T)p;
        }

        /// <summary>
        /// Initializes a new SqlTransaction implementation with Read Committed IsolationLevel.
        /// </summary>
        public static SqlTransaction BeginTransaction()
        {
            return BeginTransaction("", IsolationLevel.ReadCommitted);
        }



        /// <summary>
        /// Initializes a new SqlTransaction implementation with the specified IsolationLevel.
        /// </summary>
        public static SqlTransaction BeginTransaction(IsolationLevel isolationLevel)
        {
            return BeginTransaction("", isolationLevel);
        }



        /// <summary>
        /// Initializes a new SqlTransaction implementation with Read Committed IsolationLevel and
        /// a specified transaction name.
        /// </summary>
        public static SqlTransaction BeginTransaction(string transactionName)
        {
            return BeginTransaction(transactionName, IsolationLevel.ReadCommitted);
        }


        /// <summary>
        /// Initializes a new SqlTransaction implementation with the specified IsolationLevel and
        /// the specified transaction name.
        /// </summary>
        public static SqlTransaction BeginTransaction(string transactionName, IsolationLevel isolationLevel)
        {
            SqlTransaction transaction;
            SqlConnection connection = DataHelper.CreateSqlConnection();
            connection.Open();

            // An empty name starts an unnamed transaction; a null name is passed to the named
            // overload.
            if (transactionName == String.Empty)
            {
                transaction = connection.BeginTransaction(isolationLevel);
            }
            else
            {
                transaction = connection.BeginTransaction(isolationLevel, transactionName);
            }
            return transaction;
        }


        /// <summary>
        /// Commits the specified transaction.
        /// </summary>
        /// <param name="transaction">The SqlTransaction object to be committed.</param>
        public static void CommitTransaction(IDbTransaction transaction)
        {
            // Remember the connection associated with the transaction, so that 
            // we can close it off subsequently to the commit/rollback of the transaction
            SqlConnection connection = ((SqlTransaction)transaction).Connection;

            //commit the transaction
            transaction.Commit();

            //close the prior database connection
            CloseConnection(connection);
        }

        /// <summary>
        /// Rolls back the specified transaction.
        /// </summary>
        /// <param name="transaction">The SqlTransaction object to be rolled back.</param>
        public static void RollbackTransaction(IDbTransaction transaction)
        {

            // Remember the connection associated with the transaction, so that 
            // we can close it off subsequently to the commit/rollback of the transaction
            SqlConnection connection = ((SqlTransaction)transaction).Connection;

            //rollback the transaction
            transaction.Rollback();

            //close the prior database connection
            CloseConnection(connection);
        }

        /// <summary>
        /// Take a nullable data field out of the reader and coerce it into the type desired.  Consequently if the field does not 
        /// have a value in the reader, the return value will be the default value specified 
        /// </summary>
        /// <typeparam name="T">The type we are trying to retrieve from the backend</typeparam>
        /// <param name="reader">The reader that we want to take the value from</param>
        /// <param name="columnName">The name of the column that we want to convert</param>
        /// <param name="defaultValue">The value returned when the column is missing or null</param>
        /// <returns>A typed and coerced version of the value in the column, or the default value
        /// if the column does not exist or the value stored is a db null</returns>
        public static T TryGetValueFromReader<T>(IDataReader reader, string columnName, T defaultValue)
        {
            // Extended readers do their own lookup and conversion, so the fallback below is
            // skipped for them.
            var extendedReader = reader as IExtendedDataReader;
            if (extendedReader != null)
            {
                return extendedReader.TryGetValue<T>(columnName, defaultValue);
            }

            object value = null;
            try
            {
                // An unknown column name throws IndexOutOfRangeException, which is caught so a
                // missing column gives the default value.
                value = reader[columnName];
            }
            catch (IndexOutOfRangeException)
            {
                value = null;
            }

            if (value == null || value == DBNull.Value)
            {
                return defaultValue;
            }
            // Convert.ChangeType cannot target nullable or enum types, so for T such as int? a
            // non-null value here throws InvalidCastException.
            if (typeof(T) != value.GetType())
                return (T)Convert.ChangeType(value, typeof(T));
            return (T)value;
        }

        /// <summary>
        /// Take a nullable data field out of the row and coerce it into the type desired.  Consequently if the field does not 
        /// have a value in the row, the return value will be the default value specified 
        /// </summary>
        /// <typeparam name="T">The type we are trying to retrieve from the backend</typeparam>
        /// <param name="row">The row that we want to take the value from</param>
        /// <param name="columnName">The name of the column that we want to convert</param>
        /// <param name="defaultValue">The value returned when the column is missing or null</param>
        /// <returns>A typed and coerced version of the value in the column, or the default value
        /// if the column does not exist or the value stored is a db null</returns>
        public static T TryGetValueFromRow<T>(DataRow row, string columnName, T defaultValue)
        {
            object value = null;
            if (row.Table.Columns.Contains(columnName))
            {
                value = row[columnName];
            }
            else
            {
                value = null;
            }
            Type type = typeof(T);
            if (value == null || value == DBNull.Value)
            {
                return defaultValue;
            }
            else
            {
                // Any generic T is treated as Nullable<T>; the value is converted to the
                // underlying type, e.g. a long column read as int? becomes int.
                if (type.IsGenericType == true)
                {
                    return (T)Convert.ChangeType(value,
                        new NullableConverter(type).UnderlyingType);
                }
                else if (type.IsEnum)
                {
                    // Enums are unboxed directly, so the column value must already be the enum's
                    // underlying type, e.g. an int for an int-based enum.
                    return (T)value;
                }
                else
                {
                    if (typeof(T) != value.GetType())
                        return (T)Convert.ChangeType(value, typeof(T));
                    return (T)value;
                }
            }
        }

        /// <summary>The value for the key, or default(T) when it is missing or null.</summary>
        public static T TryGetValueFromDictionary<T>(IDictionary dictionary, string key)
        {
            return TryGetValueFromDictionary(dictionary, key, default(T));
        }

        /// <summary>
        /// Take a nullable data field out of the dictionary and coerce it into the type desired.  Consequently if the key does not 
        /// have a value in the dictionary, the return value will be the default value specified 
        /// </summary>
        /// <typeparam name="T">The type we are trying to retrieve</typeparam>
        /// <param name="dictionary">The dictionary that we want to take the value from</param>
        /// <param name="key">The key of the entry that we want to convert</param>
        /// <param name="defaultValue">The value returned when the key is missing or its value is null</param>
        /// <returns>A typed and coerced version of the value stored for the key, or the default value
        /// if the key does not exist or the value stored is null</returns>
        public static T TryGetValueFromDictionary<T>(IDictionary dictionary, string key, T defaultValue)
        {
            if (dictionary.Contains(key))
            {
                Type type = typeof(T);

                // could return null, cannot go to the convert as this may fail !!
                var dictionaryValue = dictionary[key];

                if (dictionaryValue == null) return defaultValue;

                // An enum name is parsed case-sensitively; an unknown name throws
                // ArgumentException.
                if (type.IsEnum && dictionaryValue is string)
                {
                    return (T)Enum.Parse(type, Convert.ToString(dictionaryValue), false);
                }
                else
                    if (type.IsGenericType && type.IsValueType && dictionaryValue != null && !string.IsNullOrEmpty(dictionaryValue.ToString()))
                {
                    return (T)Convert.ChangeType(dictionaryValue,
                        new NullableConverter(type).UnderlyingType);
                }
                else if (type.IsGenericType && type.IsValueType && (dictionaryValue == null || string.IsNullOrEmpty(dictionaryValue.ToString())))
                {
                    return defaultValue;
                }
                else
                {
                    if (typeof(T) != dictionaryValue.GetType())
                    {
                        if (typeof(T) == typeof(decimal))
                        {
                            decimal dValue = 0;
                            // Parsing tries the current culture first, then the invariant one, so
                            // "1.234,5" and "1,234.5" both work depending on culture. If both fail
                            // the value becomes 0, not the default.
                            if (!decimal.TryParse(dictionaryValue.ToString(),
                                NumberStyles.Float | NumberStyles.AllowThousands | NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite | NumberStyles.AllowLeadingSign | NumberStyles.AllowTrailingSign,
                                CultureInfo.CurrentCulture, out dValue))
                            {
                                decimal.TryParse(dictionaryValue.ToString(),
                                NumberStyles.Float | NumberStyles.AllowThousands | NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite | NumberStyles.AllowLeadingSign | NumberStyles.AllowTrailingSign,
                                CultureInfo.InvariantCulture, out dValue);
                            }
                            dictionaryValue = dValue;
                        }

                        return (T)Convert.ChangeType(dictionaryValue, typeof(T));
                    }
                    return (T)dictionaryValue;
                }
            }
            else
            {
                return defaultValue;
            }
        }

        /// <summary>
        /// Take a nullable value out of the xml attribute and coerce it into the type desired.  Consequently if the attribute does not 
        /// exist, the return value will be the default value specified 
        /// </summary>
        /// <typeparam name="T">The type we are trying to retrieve</typeparam>
        /// <param name="attribute">The attribute that we want to take the value from</param>
        /// <param name="defaultValue">The value returned when the attribute is missing</param>
        /// <returns>A typed and coerced version of the attribute value, or the default value
        /// if the attribute does not exist</returns>
        public static T TryGetValueFromAttribute<T>(XmlAttribute attribute, T defaultValue)
        {
            object value = null;
            if (attribute != null)
            {
                value = attribute.Value;
            }
            else
            {
                value = null;
            }
            Type type = typeof(T);
            if (value == null || value == DBNull.Value)
            {
                return defaultValue;
            }
            else
            {
                if (type.IsGenericType == true)
                {
                    return (T)Convert.ChangeType(value,
                        new NullableConverter(type).UnderlyingType);
                }
                else
                {
                    if (typeof(T) != value.GetType())
                        return (T)Convert.ChangeType(value, typeof(T));
                    return (T)value;
                }
            }
        }

        /// <summary>The value of the child node, or default(T) when it is missing or empty.</summary>
        public static T TryGetValueFromNode<T>(XmlNode node, string name)
        {
            return TryGetValueFromNode(node, name, default(T));
        }

        /// <summary>
        /// Take a nullable value out of a child of the xml node and coerce it into the type desired.  Consequently if the child does not 
        /// have a value, the return value will be the default value specified 
        /// </summary>
        /// <typeparam name="T">The type we are trying to retrieve</typeparam>
        /// <param name="node">The node that we want to take the value from</param>
        /// <param name="name">The xpath of the child node that we want to convert</param>
        /// <param name="defaultValue">The value returned when the child node is missing or empty</param>
        /// <returns>A typed and coerced version of the child node value, or the default value
        /// if the node does not exist or has no value</returns>
        public static T TryGetValueFromNode<T>(XmlNode node, string name, T defaultValue)
        {
            // zero length responses fail.
            if (node == null)
                return defaultValue;

            object value = null;
            XmlNode selectedNode = node.SelectSingleNode(name);
            if (selectedNode != null && selectedNode.HasChildNodes)
            {
                // Only the first child's text is read, so a value split across text and CDATA
                // nodes is cut short.
                value = selectedNode.FirstChild.Value;
            }
            else
            {
                value = null;
            }
            Type type = typeof(T);
            if (value == null || value == DBNull.Value)
            {
                return defaultValue;
            }
            else
            {
                if (type.IsGenericType == true)
                {
                    return (T)Convert.ChangeType(value,
                        new NullableConverter(type).UnderlyingType);
                }
                else
                {
                    if (typeof(T) != value.GetType())
                        return (T)Convert.ChangeType(value, typeof(T));
                    return (T)value;
                }
            }
        }

        public static T TryGetValueFromJToken<T>(JToken token, string key, T defaultValue)
        {
            // The token's text is converted, so a JSON true becomes "True" before conversion.
            // Nullable and enum T are not supported by Convert.ChangeType.
            return token[key] == null ? defaultValue : (T)Convert.ChangeType(token[key].ToString(), typeof(T));
        }

        public static List<T> TryGetValueFromJToken<T>(JToken token, string key, List<T> defaultValue)
        {
            // Each element of the array at the key is converted the same way; a non-array value
            // throws when it is enumerated.
            return token[key] == null ? defaultValue : token[key].Select((JToken y) => (T)Convert.ChangeType(y.ToString(), typeof(T))).ToList();
        }

        /// <summary>
        /// Given a value inside one of the tables, attempt to set it to the row in question
        /// </summary>
        /// <typeparam name="T">The type to optionally coerse it to in the db table</typeparam>
        /// <param name="row">The row in which to set the value</param>
        /// <param name="columnName">The column by name</param>
        /// <param name="input">A string that represents an input type</param>
        public static void TrySetValueInRow<T>(DataRow row, string columnName, string input)
        {
            // Any conversion or assignment failure is ignored and the row keeps its previous
            // value.
            try
            {
                TypeConverter convertor = TypeDescriptor.GetConverter(typeof(T));
                object value = convertor.ConvertFromString(input);
                row[columnName] = value;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Given a value inside one of the tables, attempt to set it to the row in question
        /// </summary>
        /// <typeparam name="T">The type to optionally coerse it to in the db table</typeparam>
        /// <param name="row">The row in which to set the value</param>
        /// <param name="columnName">The column by name</param>
        /// <param name="input">A string (or null) that represents the input type</param>
        /// <param name="defaultValue">A value that should be within a row column value</param>
        public static void TrySetValueInRow<T>(DataRow row, string columnName, string input, T defaultValue)
        {
            try
            {
                var convertor = TypeDescriptor.GetConverter(typeof(T));
                var value = convertor.ConvertFromString(input);
                row[columnName] = value;
            }
            catch
            {
                // On failure the default is written instead; this can itself throw if the column
                // rejects that type.
                row[columnName] = defaultValue;
            }
        }

        /// <summary>
        /// Determines if the database is using double byte string data types. This property
        /// is lazy loaded when requested - and saves the response within the object for future requests.
        /// </summary>
        public static bool IsDatabaseDoubleByte
        {
            get
            {
                // The check and set are not locked, so concurrent first reads may each query the
                // database; they all store the same result.
                if (_isDatabaseDoubleByte == null)
                {
                    // grab the information from the database, 
                    // as the data type name 
                    try
                    {
                        using (var connection = CreateDbConnection())
                        {
                            connection.Open();
                            // Comparing with NULL matches no rows, and SchemaOnly returns no rows
                            // either; only the column metadata is wanted, from which the database
                            // string type is inferred.
                            const string tsql = "SELECT Entity FROM tbEntity WHERE Entity = NULL;";
                            var selectCommand = CreateCommand(tsql, connection, CommandType.Text, null);

                            using (var reader = new MxDataReader(selectCommand.ExecuteReader(CommandBehavior.SchemaOnly | CommandBehavior.CloseConnection)))
                            {
                                var typeName = TryGetValueFromRow(reader.GetSchemaTable().Rows[0], "DataTypeName", "").ToLower();
                                // Only nvarchar counts as double-byte; the lowercase comparison
                                // makes the check case-insensitive.
                                _isDatabaseDoubleByte = typeName == "nvarchar";
                            }
                        }
                    }
                    catch (Exception ex)
                    {

                        // can log exceptions as this is a very low level general call
                        HandleException(ex);

                        // defaults to false, as this is the only backup safe option
                        _isDatabaseDoubleByte = false;
                    }
                }

                return _isDatabaseDoubleByte.Value;
            }
        }

        /// <summary>
        /// Gets the pertinent var char type, if the database is using double byte, it 
        /// will return NVarChar, otherwise it will return varchar
        /// </summary>
        public static SqlDbType SqlVarCharType
        {
            get
            {
                if (_sqlVarCharType == null)
                {
                    _sqlVarCharType = IsDatabaseDoubleByte ? SqlDbType.NVarChar : SqlDbType.VarChar;
                }
                return _sqlVarCharType.Value;
            }
        }

        /// <summary>
        /// Gets the pertinent char type, if the database is using double byte, it 
        /// will return NChar, otherwise it will return char
        /// </summary>
        public static SqlDbType SqlCharType
        {
            get
            {
                if (_sqlCharType == null)
                {
                    _sqlCharType = IsDatabaseDoubleByte ? SqlDbType.NChar : SqlDbType.Char;
                }
                return _sqlCharType.Value;
            }
        }

        /// <summary>
        /// Gets the pertinent text type, if the database is using double byte, it 
        /// will return NText, otherwise it will return Text
        /// </summary>
        public static SqlDbType SqlTextType
        {
            get
            {
                if (_sqlTextType == null)
                {
                    _sqlTextType = IsDatabaseDoubleByte ? SqlDbType.NText : SqlDbType.Text;
                }
                return _sqlTextType.Value;
            }
        }

        /// <summary>
        /// Creates a data table for querying in a stored procedure
        /// </summary>
        /// <typeparam name="T">The type of objects being queried</typeparam>
        /// <param name="values"></param>
        /// <returns></returns>
        public static DataTable CreateDataTable<T>(List<T> values)
        {
            DataTable dataTable = new DataTable();
            // The single column is named Value, so a table type passed with this table must take
            // its column by position or have a matching column.
            dataTable.Columns.Add(new DataColumn("Value", typeof(T)));

            foreach (var value in values)
            {
                DataRow dataRow = dataTable.NewRow();
                dataRow[0] = value;
                dataTable.Rows.Add(dataRow);
            }

            return dataTable;
        }

        /// <summary>
        /// The table argument is not used; only the first column of each row is read and unboxed,
        /// so it must already hold T.
        /// </summary>
        public static List<T> GetListFromReader<T>(DataTable cardsToCheck, Func<IDataReader> readerDelegate)
        {
            List<T> list = new List<T>();

            using (IDataReader reader = readerDelegate.Invoke())
            {
                //Populate the collection.
                while (reader.Read())
                {
                    list.Add((T)reader.GetValue(0));
                }
            }


            return list;
        }

        /// <summary>
        /// Scrubs a data string of unwanted formatting characters, including trimming whitespace
        /// from the start and the end of the string.
        /// </summary>
        /// <param name="input">String to sanitize</param>
        /// <returns>Sanitized string</returns>
        public static string SanitizeString(string input)
        {
            if (string.IsNullOrEmpty(input)) return input;

            string output = input;
            
            // Remove tabs
            output = output.Replace("\t", "");

            // Remove new lines
            output = output.Replace("\r\n", "");

            // Trim the remaining whitespace
            output = output.Trim();
            
            return output;
        }
    }
}
