/*
 * Looks up the account payment rows of one docket, picked out by date, time, POS id, shift,
 * operator and docket number. The instance method asks the static reader method for an IDataReader
 * and wraps it in an AcctPaymentList. The static method either opens its own connection from
 * BreezeConfiguration or borrows the one behind a caller's transaction. Errors go to
 * DataHelper.HandleException, which either rethrows them or lets a null result pass up through
 * both layers.
 */
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;
using System;
using System.Data;

namespace Brinofen.POS.Breeze.Data
{
    public class AcctPaymentRepository : IAcctPaymentRepository
    {
        /// <summary>
        /// Interface entry point. It runs without a transaction, so the query gets a connection of
        /// its own. It returns null rather than an empty list when the reader method swallowed an
        /// error.
        /// </summary>
        public AcctPaymentList GetAcctPaymentList(short site,
            DateTime date,
            DateTime time,
            int posID,
            short shift,
            short operatorID,
            int docket)
        {
            IDataReader idr = GetAcctPaymentList_Reader(site, date, time, posID, shift, operatorID, docket);
            if (idr == null) return null;
            return new AcctPaymentList(idr);
        }

        /// <summary>
        /// With a transaction, the query runs on transaction.Connection and that connection stays
        /// open for the caller. With null, a fresh connection is opened here and tied to the
        /// returned reader.
        /// </summary>
        public static IDataReader GetAcctPaymentList_Reader(short site,
            DateTime date,
            DateTime time,
            int pOSId,
            short shift,
            short operatorID,
            int docket,
            IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // Uses exact equality on six columns, so every key value must equal the stored
                // one. Operator comes back aliased as operatorID.
                IDbCommand cmd = DataHelper.CreateCommand(@"Select
      AcctPayment.[Site]
      ,AcctPayment.[Date]
      ,AcctPayment.[Time]
      ,AcctPayment.[POSId]
      ,AcctPayment.[Shift]
      ,AcctPayment.[Operator] as operatorID
      ,AcctPayment.[SequenceNumber]
      ,AcctPayment.[Docket]
      ,AcctPayment.[CustomerCode]
      ,AcctPayment.[CustCategory]
      ,AcctPayment.[Value]
      ,AcctPayment.[SubAcct]
      ,AcctPayment.[Swiped]
      ,AcctPayment.[Reference]
      From AcctPayment
      where
          AcctPayment.[Date] = @Date
      and AcctPayment.[Time] = @Time
      and AcctPayment.[POSId] = @PosID
      and AcctPayment.[Shift] = @Shift
      and AcctPayment.[Operator] = @OperatorID
      and AcctPayment.[Docket] = @Docket",
                    conn, CommandType.Text, transaction);

                cmd.Parameters.Add(DataHelper.CreateParameter("@Site", SqlDbType.SmallInt, DataHelper.ParameterDbValue(site)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@Time", SqlDbType.DateTime, DataHelper.ParameterDbValue(time)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@POSId", SqlDbType.Int, DataHelper.ParameterDbValue(pOSId)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@Shift", SqlDbType.SmallInt, DataHelper.ParameterDbValue(shift)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@operatorID", SqlDbType.SmallInt, DataHelper.ParameterDbValue(operatorID)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@Docket", SqlDbType.Int, DataHelper.ParameterDbValue(docket)));

                // Example: a null transaction gives CloseConnection, so closing the reader also
                // closes the connection opened above. A supplied transaction gives Default and
                // leaves its connection open.
                CommandBehavior behaviour = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behaviour));
            }
            catch (Exception ex)
            {
                // Only a connection opened here is closed on failure; a transaction's connection
                // belongs to the caller.
                if (transaction == null && conn != null)
                    conn.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }

            return null;
        }

        public static IDataReader GetAcctPaymentList_Reader(short site,
            DateTime date,
            DateTime time,
            int pOSId,
            short shift,
            short operatorID,
            int docket)
        {
            return GetAcctPaymentList_Reader(site, date, time, pOSId, shift, operatorID, docket, null);
        }
    }
}
