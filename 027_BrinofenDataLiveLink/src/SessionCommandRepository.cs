/*
 * Reads and writes remote session command rows through DataHelper. The three getters go through
 * the private Select helper, which opens a connection and returns a reader whose command was run
 * with CommandBehavior.CloseConnection. The single-row getters turn the first row into an object
 * or return null, while the list getter hands the open reader to SessionCommandResponseList.
 * InsertRequest writes on its own connection. InsertResponse writes the response and its
 * tbLiveSync queue row inside one transaction, so a response is committed only together with its
 * queue row.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using SessionCommandResponse = Brinofen.BusinessObjects.SessionCommandResponse;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.Data.LiveLink.Interfaces;

namespace Brinofen.Data.LiveLink
{
    /// <summary>
    /// Session commands in tbSessionCommandRequest / tbSessionCommandResponse. A stored response is
    /// also queued in tbLiveSync, where the live sync sender picks it up by its id.
    /// </summary>
    public class SessionCommandRepository : ISessionCommandRepository
    {
        /// <summary>
        /// The tbLiveSync type of a queued response: the LiveData.LiveDataType member it is sent as.
        /// </summary>
        public const string LiveSyncType = "SessionCommandResponse";

        /// <summary>
        /// Several request rows may share a SessionCommandId. Top 1 with descending
        /// SessionCommandRequestID returns the one with the highest request id: for example,
        /// request ids 7 and 9 for command 3 return row 9.
        /// </summary>
        public SessionCommandRequest GetRequestByID(int sessionCommandID)
        {
            using (IDataReader reader = Select("Select Top 1 * from tbSessionCommandRequest Where SessionCommandId = @ID Order By SessionCommandRequestID DESC", sessionCommandID))
            {
                // The constructor is told not to close the reader because the using block disposes
                // it instead.
                return reader.Read() ? new SessionCommandRequest(reader, false) : null;
            }
        }

        public SessionCommandResponse GetResponseByID(int sessionCommandResponseID)
        {
            // Only the first row is read; no matching row yields null.
            using (IDataReader reader = Select("Select * from tbSessionCommandResponse Where SessionCommandResponseID = @ID", sessionCommandResponseID))
            {
                return reader.Read() ? new SessionCommandResponse(reader, false) : null;
            }
        }

        public SessionCommandResponseList GetResponseListByCommandID(int sessionCommandID)
        {
            // The reader is handed over open and is not disposed here, so
            // SessionCommandResponseList is left to read and close it. Rows arrive in response-id
            // order.
            return new SessionCommandResponseList(Select("Select * from tbSessionCommandResponse Where SessionCommandID = @ID Order By SessionCommandResponseID", sessionCommandID));
        }

        /// <summary>
        /// Runs without a transaction on a fresh connection. On success the generated identity is
        /// written back into request.SessionCommandRequestID, updating the caller's object in
        /// place. When no row is affected it returns false and leaves the id unchanged.
        /// </summary>
        public bool InsertRequest(SessionCommandRequest request)
        {
            using (SqlConnection connection = DataHelper.CreateSqlConnection())
            {
                connection.Open();
                // DateAdded comes from the server clock via GetDate(), not from the request. The
                // SQL appended by GetIdentity pairs with the @SessionCommandRequestID parameter,
                // created with the final true argument, which is read back as the new id after
                // execution.
                SqlCommand command = DataHelper.CreateCommand(
@"Insert into tbSessionCommandRequest (SessionCommandId, MachineID, CommandType, CommandAction, CommandText, DateAdded)
Values (@SessionCommandId, @MachineID, @CommandType, @CommandAction, @CommandText, GetDate())" + DataHelper.GetIdentity("@SessionCommandRequestID"),
                    connection, CommandType.Text, null);
                command.Parameters.Add(DataHelper.CreateParameter("@SessionCommandRequestID", SqlDbType.Int, 4, DBNull.Value, true));
                command.Parameters.Add(DataHelper.CreateParameter("@SessionCommandId", SqlDbType.Int, DataHelper.ParameterDbValue(request.SessionCommandId)));
                command.Parameters.Add(DataHelper.CreateParameter("@MachineID", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(request.MachineID)));
                command.Parameters.Add(DataHelper.CreateParameter("@CommandType", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(request.CommandType)));
                command.Parameters.Add(DataHelper.CreateParameter("@CommandAction", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(request.CommandAction)));
                // A size of -1 sends CommandText as nvarchar(max), so long command bodies are not
                // cut to the 100-character limit of the other text fields.
                command.Parameters.Add(DataHelper.CreateParameter("@CommandText", SqlDbType.NVarChar, -1, DataHelper.ParameterDbValue(request.CommandText)));
                if (command.ExecuteNonQuery() <= 0)
                    return false;
                request.SessionCommandRequestID = Convert.ToInt32(command.Parameters["@SessionCommandRequestID"].Value);
                return true;
            }
        }

        /// <summary>
        /// Stores the response and queues it for sending in one transaction.
        /// </summary>
        public bool InsertResponse(SessionCommandResponse response)
        {
            // Both inserts use this transaction's connection. LiveSyncData.Insert also receives
            // the transaction, so its row commits or rolls back together with the response row.
            SqlTransaction transaction = DataHelper.BeginTransaction();
            try
            {
                SqlCommand command = DataHelper.CreateCommand(
@"Insert into tbSessionCommandResponse (SessionCommandID, EntityID, MachineID, ResponseID, ResponseDate, Response, Status, DateAdded)
Values (@SessionCommandID, @EntityID, @MachineID, @ResponseID, @ResponseDate, @Response, @Status, GetDate())" + DataHelper.GetIdentity("@SessionCommandResponseID"),
                    transaction.Connection, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@SessionCommandResponseID", SqlDbType.Int, 4, DBNull.Value, true));
                command.Parameters.Add(DataHelper.CreateParameter("@SessionCommandID", SqlDbType.Int, DataHelper.ParameterDbValue(response.SessionCommandID)));
                command.Parameters.Add(DataHelper.CreateParameter("@EntityID", SqlDbType.BigInt, DataHelper.ParameterDbValue(response.EntityID)));
                command.Parameters.Add(DataHelper.CreateParameter("@MachineID", SqlDbType.NVarChar, 100, DataHelper.ParameterDbValue(response.MachineID)));
                command.Parameters.Add(DataHelper.CreateParameter("@ResponseID", SqlDbType.Int, DataHelper.ParameterDbValue(response.ResponseID)));
                command.Parameters.Add(DataHelper.CreateParameter("@ResponseDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(response.ResponseDate)));
                command.Parameters.Add(DataHelper.CreateParameter("@Response", SqlDbType.NVarChar, -1, DataHelper.ParameterDbValue(response.Response)));
                command.Parameters.Add(DataHelper.CreateParameter("@Status", SqlDbType.TinyInt, DataHelper.ParameterDbValue(response.Status)));
                // Success is decided by the queue insert below rather than by this row count.
                command.ExecuteNonQuery();
                // The new id must be read before queuing, because it is the key the live sync
                // sender uses to find this response.
                response.SessionCommandResponseID = Convert.ToInt32(command.Parameters["@SessionCommandResponseID"].Value);

                // A result of zero or less counts as not queued. The transaction is then rolled
                // back, which removes the response row as well, and false is returned even though
                // SessionCommandResponseID already holds the rolled-back id.
                bool queued = LiveSyncData.Insert(response.EntityID, LiveSyncType, response.SessionCommandResponseID.Value, transaction, 0) > 0;
                if (queued)
                    DataHelper.CommitTransaction(transaction);
                else
                    DataHelper.RollbackTransaction(transaction);
                return queued;
            }
            catch
            {
                // An exception from either insert undoes both rows before it propagates.
                DataHelper.RollbackTransaction(transaction);
                throw;
            }
        }

        /// <summary>
        /// The connection is opened before any reader exists. If ExecuteReader throws, nothing else
        /// would close it, so the catch closes it before rethrowing; on success, ownership of the
        /// connection passes to the returned reader.
        /// </summary>
        private static IDataReader Select(string sql, int id)
        {
            IDbConnection connection = DataHelper.CreateDbConnection();
            connection.Open();
            IDbCommand command = DataHelper.CreateCommand(sql, connection, CommandType.Text, null);
            command.Parameters.Add(DataHelper.CreateParameter("@ID", SqlDbType.Int, DataHelper.ParameterDbValue(id)));
            try
            {
                return new MxDataReader(command.ExecuteReader(CommandBehavior.CloseConnection));
            }
            catch
            {
                DataHelper.CloseConnection(connection);
                throw;
            }
        }
    }
}
