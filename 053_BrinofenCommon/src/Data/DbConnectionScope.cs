/*
 * Keeps a per-thread chain of scopes, each holding keyed database connections that are shared
 * inside the scope and disposed with it. Creating a scope makes it the thread's current one and
 * remembers the previous one. Dispose restores the nearest earlier scope that is still alive and
 * then disposes every connection it holds. Code reaches the active scope through Current, and
 * either registers connections with AddConnection or lets GetOpenConnection reuse or create one
 * per connection string. After Dispose, every public instance member other than Dispose throws
 * ObjectDisposedException.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;


namespace Brinofen.Common.Data
{
    public sealed class DbConnectionScope : IDisposable
    {

        #region Instance Members (Public)
        public DbConnectionScope() 
        {
            // Linking to the previous scope lets Dispose restore it, so scopes nest like a stack.
            this._priorScope = DbConnectionScope.__currentScope;
            this._connections = new Dictionary<object, DbConnection>();
            DbConnectionScope.__currentScope = this;
        }
        public DbConnectionScope(object key, DbConnection connection) : this() 
        {
            this.AddConnection(key, connection);
        }

        public void AddConnection(object key, DbConnection connection)
        {
            this.CheckDisposed();
            // A null key is stored under a private sentinel object, because Dictionary rejects
            // null keys; GetConnection maps null the same way. Adding an existing key replaces the
            // stored connection without disposing the old one.
            if (key == null) 
            {
                key = __nullKey;
            }
            this._connections[key] = connection;
        }
        public bool ContainsKey(object key) 
        {
            this.CheckDisposed();
            return this._connections.ContainsKey(key);
        }
        public void Dispose() 
        {
            if (!this.IsDisposed) 
            {
                // Only the current scope resets Current, and the loop skips earlier scopes that
                // were already disposed. Example: with A, B and C nested, disposing B first leaves
                // Current at C; disposing C then walks past B to A.
                if ((DbConnectionScope.__currentScope == this)) 
                {
                    DbConnectionScope prior = this._priorScope;
                    while (((prior != null) 
                                && prior.IsDisposed)) 
                    {
                        prior = prior._priorScope;
                    }
                    DbConnectionScope.__currentScope = prior;
                }
                IDictionary<object, DbConnection> connections = this._connections;
                // Nulling the dictionary before the loop marks the scope as disposed, so
                // IsDisposed holds even if a connection's Dispose throws.
                this._connections = null;
                foreach (DbConnection connection in connections.Values) 
                {
                    connection.Dispose();
                }
            }
        }
        public DbConnection GetConnection(object key) 
        {
            this.CheckDisposed();
            if (key == null) 
            {
                key = __nullKey;
            }
            return this._connections[key];
        }
        /// <summary>
        /// Reuses the connection stored under the connection string, or creates one from factory on
        /// first use, and opens it when its state is Closed. A null string maps to the sentinel
        /// key.
        /// </summary>
        public DbConnection GetOpenConnection(DbProviderFactory factory, string connectionString) 
        {
            this.CheckDisposed();
            object key;
            if ((connectionString == null)) 
            {
                key = __nullKey;
            }
            else 
            {
                key = connectionString;
            }
            DbConnection connection;
            if ((this._connections.TryGetValue(key, out connection) == false)) 
            {
                connection = factory.CreateConnection();
                connection.ConnectionString = connectionString;
                this._connections[key] = connection;
            }
            if ((connection.State == System.Data.ConnectionState.Closed)) 
            {
                connection.Open();
            }
            return connection;
        }
#endregion


        #region Instance Members (Private)
        private bool IsDisposed 
        {
            get 
            {
                return (this._connections == null);
            }
        }
        private void CheckDisposed() 
        {
            if (this.IsDisposed) 
            {
                throw new System.ObjectDisposedException("DbConnectionScope");
            }
        }
        #endregion


        #region Static Members (Public)
        public static DbConnectionScope Current 
        {
            get 
            {
                return __currentScope;
            }
        }
        #endregion


        #region Fields/Constants (Instance)
        private DbConnectionScope _priorScope;
        private Dictionary<object, DbConnection> _connections;
        #endregion


        #region Fields/Constants (Static)
        /// <summary>
        /// ThreadStatic gives each thread its own current scope, so scopes are not shared across
        /// threads.
        /// </summary>
        [ThreadStatic]
        private static DbConnectionScope __currentScope = null;
        private static object __nullKey = new object();
        #endregion

    }
}
