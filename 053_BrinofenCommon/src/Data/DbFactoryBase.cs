/*
 * Provides a provider-neutral factory for connections, commands and data adapters, built by
 * instantiating the concrete ADO.NET types given as type arguments. Callers pass interface types
 * in, and the public methods cast them to the provider types before calling the protected helpers,
 * so objects from another provider fail with InvalidCastException. Subclasses can override
 * currency conversion, timeout setting and identity retrieval, and they can replace the text of
 * the SQL date function.
 */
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
        /// <summary>
        /// Defaults to the SQL Server function text. Subclasses may assign another provider's
        /// equivalent, which DateFunctionName then returns.
        /// </summary>
        protected string getDateFunctionName = "GETDATE()";
        public string DateFunctionName { get { return getDateFunctionName; } }
        /// <summary>
        /// Builds SQL text around the argument; for example, Amount becomes CONVERT(MONEY, Amount).
        /// </summary>
        public virtual string ConvertToCurrency(string columnOrParameter)
        {
            return "CONVERT(MONEY, " + columnOrParameter + ")";
        }

        #region IDbFactory Members
        public IDbConnection CreateConnection(string connectionString)
        {
            return InternalCreateConnection(connectionString);
        }

        private TConnection InternalCreateConnection(string connectionString)
        {
            var connection = new TConnection();
            connection.ConnectionString = connectionString;

            return connection;
        }

        public IDbCommand CreateCommand(string commandText, IDbConnection connection, IDbTransaction transaction = null)
        {
            return InternalCreateCommand(commandText, (TConnection)connection, (TTransaction)transaction);
        }

        protected TCommand InternalCreateCommand(string commandText, TConnection connection, TTransaction transaction)
        {
            var command = new TCommand();
            command.CommandText = commandText;

            command.Connection = connection;

            // A null transaction leaves the command's Transaction property at its default.
            if (transaction != null)
            {
                command.Transaction = transaction;
            }

            return command;
        }


        /// <summary>
        /// The value is in seconds, as CommandTimeout takes it, and is stored as-is.
        /// </summary>
        public virtual void SetCommandTimeout(IDbCommand command, int waitTimeSeconds)
        {
            command.CommandTimeout = waitTimeSeconds;
        }

        public DbDataAdapter CreateDataAdapter(IDbCommand command)
        {
            var dataAdapter = new TDbDataAdapter();
            // A command that is not a DbCommand leaves SelectCommand null.
            dataAdapter.SelectCommand = command as DbCommand;
            return dataAdapter;
        }


        public long GetLastInsertedIdentityValue(IDbCommand command)
        {
            return InternalGetLastInsertedIdentityValue((TCommand)command);
        }

        protected virtual long InternalGetLastInsertedIdentityValue(TCommand command)
        {
            command.CommandText = "SELECT @@IDENTITY";
            object result = command.ExecuteScalar();

            return (result == System.DBNull.Value ? (long)-1 : (long)System.Convert.ChangeType(result, typeof(long)));
        }
        #endregion
    }
}
