/*
 * Reads shift rows joined to employee definitions for a window around a business day and wraps
 * them in a CashierShiftList. The instance method calls the reader overload without a transaction,
 * so the query opens its own connection and the reader closes it when the list's consumer closes
 * the reader.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.POS.Obrerix.BusinessObjects;

namespace Brinofen.POS.Obrerix.Data
{
	/// <summary>
	/// Database methods.
	/// </summary>
	public class CashierShiftRepository
	{
        public CashierShiftList GetCashierShiftByBusinessDay(DateTime businessDay)
        {
            return new CashierShiftList(GetCashierCloseRecords_Reader(businessDay));
        }

        /// <summary>
        /// Reads CashierClose Record for processing, Data Source Table:[empldef]
        /// </summary>
        public static IDataReader GetCashierCloseRecords_Reader(DateTime startDate, IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(ObrerixConfiguration.ObrerixConnectionString);
                    conn.Open();
                }
                else
                {
                    conn = transaction.Connection;
                }

                // The window spans three days. For a startDate at midnight on day 10 it keeps
                // shifts ending from day 9 00:00 up to, but not including, day 12 00:00. The
                // requested date is echoed as BusinessDay on every row.
                string cmdText = @"SELECT
                s.enddate PollDate,
                @startDate BusinessDay,
                e.number CashierId,
                e.name1 CashierName
            FROM shift s
            JOIN empldef e on e.id=s.emp_seq
            WHERE
             s.enddate>=dateadd(day,-1,@startDate) AND s.enddate<dateadd(day,2,@startDate)
";

                IDbCommand cmd = DataHelper.CreateCommand(cmdText, conn, CommandType.Text, transaction);
                cmd.Parameters.Add(DataHelper.CreateParameter("@startDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(startDate)));

                // CloseConnection ties an owned connection's lifetime to the reader, and Default
                // leaves a transaction's borrowed connection open.
                CommandBehavior behavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behavior));
            }
            catch (Exception ex)
            {
                // No reader reached the caller, so an owned connection is closed here or it would
                // stay open.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                // Rethrows only when the handler says so; otherwise null is returned.
                if (DataHelper.HandleException(ex)) throw;
            }
            return null;
        }

        public static IDataReader GetCashierCloseRecords_Reader(DateTime startDate)
        {
            return GetCashierCloseRecords_Reader(startDate, null);
        }
    }
}
