/*
 * Runs SQL Server statements over connections built from one shared static connection string. Each
 * execute method either opens and disposes its own connection or, when given a transaction, runs
 * on that transaction's connection and leaves it open. Before a command, SetExecutionOption sends
 * a SET statement on the same connection to switch NOEXEC or PARSEONLY on, and afterwards switches
 * both off. ExecuteBatch splits a script with SqlBatchParser and sends each piece through
 * ExecuteCommandNonQuery.
 */
using System;

using System.Data;
using System.Data.SqlClient;

namespace Brinofen.MSBuild.Data
{
    internal static class DataAccess
    {
        #region Constants
        /// <summary>
        /// SQL Server SET options: NOEXEC compiles statements without running them, and PARSEONLY
        /// only checks syntax.
        /// </summary>
        internal const String CmdNoExec = @"set noexec on;";
        internal const String CmdParseOnly = "set parseonly on;";
        internal const String CmdNoExecOff = "set noexec off;";
        internal const String CmdParseOnlyOff = "set parseonly off;";
        #endregion
        #region Static Members
        /// <summary>
        /// Static and shared by every caller, so it must be set before any method that creates a
        /// connection.
        /// </summary>
        public static string ConnectionString { set; get; }

        #endregion

        /// <summary>
        /// Opens a new connection that only the returned transaction refers to; the execute methods
        /// never close a transaction's connection.
        /// </summary>
        public static IDbTransaction BeginTransaction()
        {
            IDbTransaction trx = null;
            IDbConnection conn = CreateDbConnection();
            conn.Open();
            trx = conn.BeginTransaction();
            return trx;
        }
        public static Object ExcecuteCommandScalar(String sql)
        {
            return ExcecuteCommandScalar(sql, ExecutionTypes.Default, null);
        }
        public static Object ExcecuteCommandScalar(String sql, IDbTransaction trx)
        {
            return ExcecuteCommandScalar(sql, ExecutionTypes.Default, trx);
        }
        public static Object ExcecuteCommandScalar(String sql, ExecutionTypes execType, IDbTransaction trx)
        {
            Object result = null;
            // With a transaction the command must use that transaction's connection, because
            // SqlClient rejects a command on a connection with a pending transaction unless
            // Transaction is set.
            IDbConnection conn = (trx == null) ? CreateDbConnection() : trx.Connection;
            try
            {
                IDbCommand comm = GetCommand(conn);
                comm.CommandText = sql;
                comm.Transaction = trx;
                // A transaction's connection is already open; only a freshly created one needs
                // opening.
                if (trx == null)
                {
                    conn.Open();
                }
                // The option is set on the same connection right before the command and reset to
                // default afterwards, since SET options persist for the session.
                SetExecutionOption(conn, execType, trx);
                result = comm.ExecuteScalar();
                SetExecutionOption(conn, ExecutionTypes.Default, trx);
            }
            finally
            {
                // Only connections this method created are disposed; a caller's transaction
                // connection stays open.
                if (trx == null)
                {
                    conn.Dispose();
                }
            }

            return result;
        }
        /// <summary>
        /// The caller owns the connection and the returned reader; the connection is opened only if
        /// it is Closed.
        /// </summary>
        public static IDataReader ExcecuteQuery(String sql, IDbConnection conn)
        {
            IDataReader reader = null;
            IDbCommand comm = GetCommand(conn);
            comm.CommandText = sql;
            if (conn.State == ConnectionState.Closed)
            {
                conn.Open();
            }
            //if the connection is open already then it will reuse the connection
            reader = comm.ExecuteReader();


            return reader;
        }




        public static Object ExecuteCommandNonQuery(String sql)
        {
            return ExecuteCommandNonQuery(sql, null);
        }
        public static Object ExecuteCommandNonQuery(String sql, IDbTransaction trx)
        {
            return ExecuteCommandNonQuery(sql, ExecutionTypes.Default, trx);
        }
        public static Object ExecuteCommandNonQuery(string sql, ExecutionTypes execType)
        {
            return ExecuteCommandNonQuery(sql, execType, null);
        }
        /// <summary>
        /// Returns the affected row count from ExecuteNonQuery, boxed as Object.
        /// </summary>
        public static Object ExecuteCommandNonQuery(String sql, ExecutionTypes execType, IDbTransaction trx)
        {
            int result = 0;
            IDbConnection conn = (trx == null) ? CreateDbConnection() : trx.Connection;
            try
            {
                IDbCommand comm = GetCommand(conn);
                comm.Transaction = trx;
                comm.CommandText = sql;
                if (trx == null)
                {
                    conn.Open();
                }
                // The finally resets the options even when the command throws, so a reused
                // transaction connection is not left in NOEXEC or PARSEONLY mode.
                try
                {
                    SetExecutionOption(conn, execType, trx);
                    result = comm.ExecuteNonQuery();
                }
                finally
                {
                    SetExecutionOption(conn, ExecutionTypes.Default, trx);
                }
            }
            finally
            {
                if (trx == null)
                {
                    conn.Dispose();
                }
            }
            return result;
        }


        public static void ExecuteBatch(String sqlBatch, ExecutionTypes execType)
        {
            ExecuteBatch(sqlBatch, execType, null);
        }
        /// <summary>
        /// Each piece runs as its own non-query with the same option; with no transaction each
        /// piece opens its own connection, so earlier pieces stay committed if a later one fails.
        /// </summary>
        public static void ExecuteBatch(String sqlBatch, ExecutionTypes execType, IDbTransaction trx)
        {
            SqlBatchParser parser = new SqlBatchParser(sqlBatch);
            foreach (String sql in parser.Parse())
            {
                ExecuteCommandNonQuery(sql, execType, trx);
            }
        }
        internal static void SetExecutionOption(IDbConnection conn, ExecutionTypes execType, IDbTransaction trx)
        {
            IDbCommand comm = GetCommand(conn);
            comm.Transaction = trx;
            // RefreshMeta has no case and, like Default, falls to turning both options off.
            switch (execType)
            {
                case ExecutionTypes.NoExec:
                    {
                        comm.CommandText = DataAccess.CmdNoExec;
                        break;
                    }
                case ExecutionTypes.ParseOnly:
                    {
                        comm.CommandText = DataAccess.CmdParseOnly;
                        break;
                    }
                default:
                    {
                        // Both OFF statements go in one command, so one round trip clears
                        // whichever option was set.
                        comm.CommandText = DataAccess.CmdParseOnlyOff + DataAccess.CmdNoExecOff;
                        break;
                    }
            }
            comm.ExecuteNonQuery();
        }
        internal static IDbConnection CreateDbConnection()
        {
            return new SqlConnection(ConnectionString);
        }
        private static IDbCommand GetCommand(IDbConnection conn)
        {
            IDbCommand comm = conn.CreateCommand();
            // CommandTimeout is in seconds, so 1200 allows each command 20 minutes.
            comm.CommandTimeout = 1200;
            return comm;
        }
    }
}
