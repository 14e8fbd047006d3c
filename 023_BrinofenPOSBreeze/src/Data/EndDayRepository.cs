/*
 * Lists the end-of-day rows of one date that have no tbMxDEMTransaction row of the given record
 * type yet, and returns them as an EndDayList built over an IDataReader. The static reader method
 * works either on its own connection or inside a caller's transaction.
 */
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;
using System;
using System.Data;

namespace Brinofen.POS.Breeze.Data
{
    public class EndDayRepository : IEndDayRepository
    {
        /// <summary>
        /// Returns null when the reader method handled an error without rethrowing.
        /// </summary>
        public EndDayList GetEndDayList(DateTime date, string recordType)
        {
            IDataReader idr = GetEndDayList_Reader(date, recordType);
            if (idr == null) return null;
            return new EndDayList(idr);
        }

        public static IDataReader GetEndDayList_Reader(DateTime date, string recordType, IDbTransaction transaction)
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

                // Unlike the cash drop queries, this match also requires the same Shift. A
                // tbMxDEMTransaction row recorded for another shift therefore does not hide an
                // end-of-day row.
                IDbCommand cmd = DataHelper.CreateCommand(@"Select
      EndDay.[Site]
      ,EndDay.[Date]
      ,EndDay.[Time]
      ,EndDay.[POSId]
      ,EndDay.[Shift]
      ,EndDay.[Operator] as operatorID
      ,EndDay.[SequenceNumber]
      From EndDay
      left join tbMxDEMTransaction mx
      on EndDay.Date = mx.Date
      and EndDay.Time = mx.Time
      and EndDay.POSId = mx.POSId
      and EndDay.Shift = mx.Shift
      and EndDay.Operator = mx.OperatorID
      and EndDay.SequenceNumber = mx.[ID]
      and mx.Type = @RecordType 
      and EndDay.Date=@Date
      where
      mx.ID IS NULL
      and EndDay.Date=@Date",
                    conn, CommandType.Text, transaction);

                cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

                // CloseConnection ties the connection opened above to the reader; Default leaves a
                // transaction's connection open.
                CommandBehavior behaviour = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behaviour));
            }
            catch (Exception ex)
            {
                // On failure, a connection opened here is disposed; a transaction's connection is
                // left to its owner.
                if (transaction == null && conn != null)
                    conn.Dispose();
                if (DataHelper.HandleException(ex))
                    throw;
            }

            return null;
        }

        public static IDataReader GetEndDayList_Reader(DateTime date, string recordType)
        {
            return GetEndDayList_Reader(date, recordType, null);
        }
    }
}
