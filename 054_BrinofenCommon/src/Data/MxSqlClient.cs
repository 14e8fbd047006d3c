/*
 * Binds the generic DbFactoryBase to the SqlClient connection, transaction, command and data
 * adapter types. Also provides ConnectionHolder, an IDbTransaction whose Dispose closes the
 * connection it holds.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;

namespace Brinofen.Common.Data
{
    public class SqlDbFactory : DbFactoryBase<SqlConnection, SqlTransaction, SqlCommand, SqlDataAdapter>
    {
    }

    public class ConnectionHolder : IDbTransaction
    {
        private bool _disposed;
        public IDbConnection Connection { get; set; }

        public void Commit()
        {
            throw new NotImplementedException();
        }

        public IsolationLevel IsolationLevel
        {
            get { throw new NotImplementedException(); }
        }

        public void Rollback()
        {
            throw new NotImplementedException();
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Closes Connection only when it is open. A null or already closed Connection is left
        /// alone, and _disposed makes later calls do nothing.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (!_disposed)
            {
                if (Connection != null)
                {
                    if (Connection.State == ConnectionState.Open)
                    {
                        Connection.Close();
                    }
                }

                _disposed = true;
            }
        }
    }
}
