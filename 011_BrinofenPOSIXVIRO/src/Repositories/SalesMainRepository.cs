/*
 * Looks up the latest stored version of a sales record in tbSalesMain by transaction id, business
 * day and record type. The convenience method wraps the reader overload and maps at most one row
 * into a Sales object, returning null when there is none. The reader overload either opens its own
 * connection or borrows the connection of a supplied transaction. The reader it returns owns that
 * connection only in the first case.
 */
using System;
using System.Data;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.IXVIRO.Repositories
{
    public class SalesMainRepository
    {
        public static Sales GetOriginalOrderRecord(long transactionID, DateTime businessDay, string recordType)
        {
            // Disposing the reader here also closes the connection that the no-transaction
            // overload opened.
            using (IDataReader dataReader = GetOriginalOrderRecord_Reader(transactionID, businessDay, recordType))
            {
                if (dataReader.Read())
                    return new Sales(dataReader);
                return null;
            }
        }

        public static IDataReader GetOriginalOrderRecord_Reader(long transactionID, DateTime businessDay, string recordType, IDbTransaction transaction)
        {
            IDbConnection connection = null;
            try
            {
                if (transaction == null)
                {
                    connection = Brinofen.Common.Data.DataHelper.CreateDbConnection();
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // TOP 1 with TransactionVersion descending returns only the highest version; for
                // example, versions 1, 2 and 3 give version 3.
                var command = Brinofen.Common.Data.DataHelper.CreateCommand(
@"SELECT TOP 1 SalesMainID, RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, 
	            PLUCodeID, PLUCode, SequenceNo, Flag, ApplyTax, ItemTax, ItemDiscount, PriceLevel, DateAdded, SubTypeDescription, POSTransactionID, TransactionVersion,
	            SyncToken, ParentId, BusinessDay
            FROM tbSalesMain
            WHERE BusinessDay = @BusinessDay
            AND RecordType = @RecordType
            AND TransactionID = @TransactionID
            ORDER BY TransactionVersion DESC
",
                    connection, CommandType.Text, transaction);
                command.Parameters.Add(Brinofen.Common.Data.DataHelper.CreateParameter("@TransactionID", SqlDbType.BigInt,
                    Brinofen.Common.Data.DataHelper.ParameterDbValue(transactionID)));
                command.Parameters.Add(Brinofen.Common.Data.DataHelper.CreateParameter("@BusinessDay", SqlDbType.DateTime,
                    Brinofen.Common.Data.DataHelper.ParameterDbValue(businessDay)));
                // The parameter is sized to one character, matching single-letter record types
                // such as C.
                command.Parameters.Add(Brinofen.Common.Data.DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 1,
                    Brinofen.Common.Data.DataHelper.ParameterDbValue(recordType)));
                // CloseConnection ties a self-opened connection to the reader's lifetime, while a
                // transaction's connection stays open for the caller.
                var behavior = ((transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default);
                return new Brinofen.Common.Data.MxDataReader(command.ExecuteReader(behavior));
            }
            catch (Exception ex)
            {
                // Only a connection opened here is closed; a borrowed connection belongs to the
                // transaction.
                if (transaction == null)
                    Brinofen.Common.Data.DataHelper.CloseConnection(connection);
                // HandleException decides whether the error propagates; when it does not, the
                // method returns null.
                if (Brinofen.Common.Data.DataHelper.HandleException(ex))
                    throw;
                return null;
            }
        }

        public static IDataReader GetOriginalOrderRecord_Reader(long transactionID, DateTime businessDay, string recordType)
        {
            return GetOriginalOrderRecord_Reader(transactionID, businessDay, recordType, null);
        }
    }
}
