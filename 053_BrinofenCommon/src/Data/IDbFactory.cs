/*
 * Hides a database provider behind one interface. It creates connections, commands and data
 * adapters, and supplies provider-specific pieces: identity retrieval, a currency conversion
 * expression and the date function name.
 */
using System.Data;
using System.Data.Common;

namespace Brinofen.Common.Data
{
    public interface IDbFactory
    {
        IDbConnection CreateConnection(string connectionString);
        /// <summary>
        /// The transaction is optional and defaults to null.
        /// </summary>
        IDbCommand CreateCommand(string commandText, IDbConnection connection, IDbTransaction transaction = null);
        /// <summary>
        /// The timeout is given in seconds, as IDbCommand.CommandTimeout takes it.
        /// </summary>
        void SetCommandTimeout(IDbCommand command, int waitTimeSeconds);
        long GetLastInsertedIdentityValue(IDbCommand command);
        DbDataAdapter CreateDataAdapter(IDbCommand command);
        string ConvertToCurrency(string columnOrParameter);
        string DateFunctionName { get; }
    }
}
