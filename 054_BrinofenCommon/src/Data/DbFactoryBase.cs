/*
 * Builds ADO.NET connections, commands and data adapters for one provider, fixed by the four type
 * arguments, behind the untyped IDbFactory interface. Each public method takes interface types and
 * casts them to the provider's own types before a protected Internal method builds the object. A
 * connection, transaction or command of another provider therefore fails at that cast with
 * InvalidCastException. Derived factories adjust the SQL dialect through the protected
 * date-function field and by overriding the currency conversion, the command timeout and the
 * identity lookup.
 */
using System;
using System.Data;
using System.Data.Common;

namespace Brinofen.Common.Data
{
    public abstract class DbFactoryBase<TConnection, TTransaction, TCommand, TDbDataAdapter> : IDbFactory
        where TConnection : IDbConnection, new()
        where TTransaction : class, IDbTransaction
        where TCommand : IDbCommand, new()
        where TDbDataAdapter : DbDataAdapter, new()
    {
        // ReSharper disable InconsistentNaming
        protected string getDateFunctionName = "GETDATE()";
        // ReSharper restore InconsistentNaming

        public string DateFunctionName
        {
            get { return getDateFunctionName; }
        }

        public virtual string ConvertToCurrency(string columnOrParameter)
        {
            return string.Format("CONVERT(MONEY, {0})", columnOrParameter);
        }

        public IDbConnection CreateConnection(string connectionString)
        {
            return InternalCreateConnection(connectionString);
        }

        private TConnection InternalCreateConnection(string connectionString)
        {
            TConnection connection = new TConnection
            {
                ConnectionString = connectionString
            };
            return connection;
        }

        public IDbCommand CreateCommand(string commandText, IDbConnection connection, IDbTransaction transaction = null)
        {
            // A null transaction passes the cast as null, because TTransaction is constrained to a
            // class, and then the command is built without one.
            return InternalCreateCommand(commandText, (TConnection)connection, (TTransaction)transaction);
        }

        protected TCommand InternalCreateCommand(string commandText, TConnection connection, TTransaction transaction)
        {
            TCommand command = new TCommand
            {
                CommandText = commandText,
                Connection = connection
            };
            // Without a transaction the command keeps its default Transaction, so it runs outside
            // any open transaction on the connection.
            if (transaction != null)
            {
                command.Transaction = transaction;
            }
            return command;
        }

        public virtual void SetCommandTimeout(IDbCommand command, int waitTimeSeconds)
        {
            command.CommandTimeout = waitTimeSeconds;
        }

        public DbDataAdapter CreateDataAdapter(IDbCommand command)
        {
            // The 'as' cast gives a null SelectCommand, rather than an exception, when the command
            // is not a DbCommand.
            var adapter = new TDbDataAdapter
            {
                SelectCommand = command as DbCommand
            };
            return adapter;
        }

        public long GetLastInsertedIdentityValue(IDbCommand command)
        {
            return InternalGetLastInsertedIdentityValue((TCommand)command);
        }

        protected virtual long InternalGetLastInsertedIdentityValue(TCommand command)
        {
            // The caller's command text is replaced here, so the command cannot be run again for
            // its earlier statement. @@IDENTITY is scoped to the connection's session, so the
            // command must use the same connection that did the insert.
            command.CommandText = "SELECT @@IDENTITY";
            object result = command.ExecuteScalar();
            // DBNull means the session has produced no identity value, which gives -1. Otherwise
            // SQL Server returns @@IDENTITY as a decimal, for example 42, which ChangeType turns
            // into 42L.
            if (result != DBNull.Value)
            {
                return (long)Convert.ChangeType(result, typeof(long));
            }

            return -1;
        }
    }
}
