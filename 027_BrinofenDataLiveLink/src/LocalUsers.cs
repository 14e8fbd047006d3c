/*
 * Reads and writes rows of the tbLocalUsers table with parameterized text SQL: a lookup by
 * POSIDName that returns an open reader, a fingerprint-only update, and a full-row update and
 * insert. Every method takes an optional IDbTransaction. When it is null, the method opens its own
 * connection through DataHelper and is responsible for closing it. Otherwise the method runs on
 * the transaction's connection and leaves that connection open for the caller. Each method has an
 * overload without the transaction that passes null, and every failure is routed through
 * DataHelper.HandleException, which decides whether it is rethrown.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using Brinofen.Common.Data;

namespace Brinofen.Data.LiveLink
{
    public class LocalUsers
    {

        #region Get [Custom]

        /// <summary>
        /// Returns a live reader, so on success the connection cannot be closed here; its lifetime
        /// is handed to the returned reader, and the caller must close or dispose that reader when
        /// done.
        /// </summary>
        public static IDataReader GetUserByPOSID_Reader(string pOSIDName, IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                // Without a transaction a fresh connection is created and opened; with one, the
                // transaction's connection is reused, because the command is bound to both the
                // connection and the transaction.
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection();
                    
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                string commandText = @"select * from tbLocalUsers where POSIDName = @POSIDName
";
                IDbCommand cmd = DataHelper.CreateCommand(commandText, conn, CommandType.Text, transaction);
                cmd.Parameters.Add(DataHelper.CreateParameter("@POSIDName", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(pOSIDName)));
                // CloseConnection ties the self-opened connection to the reader, so closing the
                // reader also closes the connection. Under a transaction Default is used instead,
                // so closing the reader leaves the caller's connection open for further commands
                // in that transaction.
                CommandBehavior behavior = (transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behavior));
            }
            catch (Exception ex)
            {
                // There is no finally block here because success must leave the connection open
                // for the reader; only on failure is the self-opened connection closed, and a
                // transaction's connection is always left to its owner.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                if (DataHelper.HandleException(ex)) throw;
            }
            // Reached only when HandleException returns false and swallows the error, so callers
            // must expect a null reader rather than an exception. A connection opened above is
            // closed on that path.
            return null;
        }

        /// <summary>
        /// Runs outside any transaction, so the connection it opens stays open until the caller
        /// closes the returned reader.
        /// </summary>
        public static IDataReader GetUserByPOSID_Reader(string pOSIDName)
        {
            return GetUserByPOSID_Reader(pOSIDName, null);
        }

        #endregion

        #region Update [Custom]

        /// <summary>
        /// Sets only the Fingerprint column on rows whose UserId matches and returns the
        /// affected-row count from ExecuteNonQuery, for example 1 for an existing user and 0 when
        /// no row has that id.
        /// </summary>
        public static int UpdateUserFingerprint(Int64 userId, string fingerPrint, IDbTransaction transaction)
        {
            // Result starts at 0 and is replaced only on success, so an error that HandleException
            // swallows also yields 0, the same value as "no matching row".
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

                string commandText = @"update tbLocalUsers set Fingerprint = @FingerPrint where UserId = @UserId
";
                IDbCommand cmd = DataHelper.CreateCommand(commandText, conn, CommandType.Text, transaction);
                cmd.Parameters.Add(DataHelper.CreateParameter("@UserId", SqlDbType.BigInt, DataHelper.ParameterDbValue(userId)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@FingerPrint", SqlDbType.NVarChar, DataHelper.ParameterDbValue(fingerPrint)));

                result = cmd.ExecuteNonQuery();
                cmd.Dispose();
            }
            catch (Exception ex)
            {
            if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
               // Because nothing outlives this call, the self-opened connection is closed on both
               // success and failure; under a transaction it is left open.
               if (transaction == null)
                   DataHelper.CloseConnection(conn);
            }
            return result;
        }

        public static int UpdateUserFingerprint(Int64 userId, string fingerPrint)
        {
            return UpdateUserFingerprint(userId, fingerPrint, null);
        }

        #endregion

        #region Update [Insert/Update]
        /// <summary>
        /// Update a tbLocalUsers object
        /// </summary>
        /// <param name="userId">Convertible to Int64</param>
        /// <param name="userName">Convertible to String</param>
        /// <param name="userPassword">Convertible to String</param>
        /// <param name="entityID">Convertible to Int64</param>
        /// <param name="firstName">Convertible to String</param>
        /// <param name="lastName">Convertible to String</param>
        /// <param name="pOSIDName">Convertible to String</param>
        /// <param name="employeeId">Convertible to Int64</param>
        /// <param name="employeeNumber">Convertible to String</param>
        /// <param name="fingerprint">Convertible to String</param>
        /// <returns>Number of rows affected</returns>
        public static int UpdateLocalUsers(Int64? userId, string userName, string userPassword, Int64? entityID, string firstName, string lastName, string pOSIDName, Int64? employeeId, string employeeNumber, string fingerprint, IDbTransaction transaction)
        {
            // Returns the affected-row count, or 0 when an error is swallowed by HandleException,
            // following the same connection rules as the other methods.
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

                // Overwrites all ten columns of the row whose UserId matches, so a caller who
                // wants to keep a column unchanged must pass that column's current value.
                string commandText = @"Update tbLocalUsers Set 
        [UserId] = @UserId,
        [UserName] = @UserName,
        [UserPassword] = @UserPassword,
        [EntityID] = @EntityID,
        [FirstName] = @FirstName,
        [LastName] = @LastName,
        [POSIDName] = @POSIDName,
        [EmployeeId] = @EmployeeId,
        [EmployeeNumber] = @EmployeeNumber,
        [Fingerprint] = @Fingerprint
 Where
        [UserId] = @UserId
";
                IDbCommand cmd = DataHelper.CreateCommand(commandText, conn, CommandType.Text, transaction);
                // @UserId appears twice in the statement, in the SET list and in the WHERE clause,
                // but it is bound once, so the same value is used for both.
                cmd.Parameters.Add(DataHelper.CreateParameter("@UserId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(userId)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@UserName", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(userName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@UserPassword", SqlDbType.NVarChar, 150, DataHelper.ParameterDbValue(userPassword)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(entityID)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@FirstName", SqlDbType.NVarChar, 35, DataHelper.ParameterDbValue(firstName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@LastName", SqlDbType.NVarChar, 35, DataHelper.ParameterDbValue(lastName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@POSIDName", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(pOSIDName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@EmployeeId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(employeeId)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@EmployeeNumber", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(employeeNumber)));
                // A size of -1 on a VarChar parameter is ADO.NET's marker for varchar(max), so the
                // fingerprint is not held to a fixed width, unlike the NVarChar parameters with
                // sizes from 35 to 150.
                cmd.Parameters.Add(DataHelper.CreateParameter("@Fingerprint", SqlDbType.VarChar, -1, DataHelper.ParameterDbValue(fingerprint)));

                result = cmd.ExecuteNonQuery();
                cmd.Dispose();
            }
            catch (Exception ex)
            {
            if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
               // Closes only a connection this method opened itself; a transaction's connection
               // stays with the caller.
               if (transaction == null)
                   DataHelper.CloseConnection(conn);
            }
            return result;
        }

        /// <summary>
        /// Executes outside any transaction, on a connection that is opened and closed within the
        /// call.
        /// </summary>
        public static int UpdateLocalUsers(Int64? userId, string userName, string userPassword, Int64? entityID, string firstName, string lastName, string pOSIDName, Int64? employeeId, string employeeNumber, string fingerprint)
        {
            return UpdateLocalUsers(userId, userName, userPassword, entityID, firstName, lastName, pOSIDName, employeeId, employeeNumber, fingerprint, null);
        }

        #endregion

        #region Insert

        /// <summary>
        /// Inserts one row with all ten columns, including UserId, so the id is supplied by the
        /// caller rather than produced here. It returns the affected-row count, normally 1, or 0
        /// when an error is swallowed.
        /// </summary>
        public static int InsertLocalUsers(Int64? userId, string userName, string userPassword, Int64? entityID, string firstName, string lastName, string pOSIDName, Int64? employeeId, string employeeNumber, string fingerprint, IDbTransaction transaction)
        {
            int result = 0;
            IDbConnection conn = null;
            try
            {

                // The connection handling is the same as in the update methods: open a new
                // connection when there is no transaction, otherwise reuse the transaction's
                // connection.
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection();
                
                    conn.Open();
                }
                else
                    conn = transaction.Connection;                    
                
                string commandText = @"Insert into tbLocalUsers (
    [UserId],
    [UserName],
    [UserPassword],
    [EntityID],
    [FirstName],
    [LastName],
    [POSIDName],
    [EmployeeId],
    [EmployeeNumber],
    [Fingerprint]
) Values (
    @UserId,
    @UserName,
    @UserPassword,
    @EntityID,
    @FirstName,
    @LastName,
    @POSIDName,
    @EmployeeId,
    @EmployeeNumber,
    @Fingerprint)
";
                IDbCommand cmd = DataHelper.CreateCommand(commandText, conn, CommandType.Text, transaction);
                // These parameter types and sizes match those in UpdateLocalUsers, so both
                // statements bind the same column widths; for example, UserName is NVarChar(50) in
                // each.
                cmd.Parameters.Add(DataHelper.CreateParameter("@UserId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(userId)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@UserName", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(userName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@UserPassword", SqlDbType.NVarChar, 150, DataHelper.ParameterDbValue(userPassword)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(entityID)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@FirstName", SqlDbType.NVarChar, 35, DataHelper.ParameterDbValue(firstName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@LastName", SqlDbType.NVarChar, 35, DataHelper.ParameterDbValue(lastName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@POSIDName", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(pOSIDName)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@EmployeeId", SqlDbType.BigInt, 8, DataHelper.ParameterDbValue(employeeId)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@EmployeeNumber", SqlDbType.NVarChar, 50, DataHelper.ParameterDbValue(employeeNumber)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@Fingerprint", SqlDbType.VarChar, -1, DataHelper.ParameterDbValue(fingerprint)));

                result = cmd.ExecuteNonQuery();
                cmd.Dispose();
            }
            catch (Exception ex)
            {

                if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
                // The finally block releases the self-opened connection even when HandleException
                // rethrows; under a transaction nothing is closed here.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
            }
            return result;
        }

        /// <summary>
        /// Executes outside any transaction, on a connection that is opened and closed within the
        /// call.
        /// </summary>
        public static int InsertLocalUsers(Int64? userId, string userName, string userPassword, Int64? entityID, string firstName, string lastName, string pOSIDName, Int64? employeeId, string employeeNumber, string fingerprint)
        {
            return InsertLocalUsers(userId, userName, userPassword, entityID, firstName, lastName, pOSIDName, employeeId, employeeNumber, fingerprint, null);
        }

        #endregion
    }
}
