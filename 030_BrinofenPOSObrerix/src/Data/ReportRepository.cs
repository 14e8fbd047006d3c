/*
 * Runs report queries for one business day: a running reading value, per-cashier void totals, and
 * the latest check close time. Each static query has an overload that takes a transaction. Given
 * null, it opens its own connection; given a transaction, it reuses that transaction's connection.
 * A convenience overload passes null, and the instance methods and
 * GetLatestTransactionDateInOneDay delegate to those. Scalar methods close an owned connection in
 * finally. Reader methods hand an owned connection to the returned reader through
 * CommandBehavior.CloseConnection and close it themselves only on failure.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.POS.Obrerix.Data.Interface;
using Brinofen.POS.Obrerix.BusinessObjects;

namespace Brinofen.POS.Obrerix.Data
{
    public class ReportRepository 
    {
        /// <summary>
        /// Delegates to the static scalar, so an error the handler swallows comes back as 0.
        /// </summary>
        public decimal GetReading(DateTime businessDay, int dayToGoBack)
        {
            return GetReading_Scalar(businessDay, dayToGoBack);
        }

        /// <summary>
        /// Rows for cashiers that already have a DeletionBefore entry for that day are absent from
        /// the list.
        /// </summary>
        public CashierDeletionList GetCashierDeletionBeforeByBusinessDay(DateTime businessDay)
        {
            return new CashierDeletionList(GetCashierDeletionBefore_Reader(businessDay));
        }
        
        public CashierDeletionList GetCashierDeletionAfterByBusinessDay(DateTime businessDay)
        {
            return new CashierDeletionList(GetCashierDeletionAfter_Reader(businessDay));
        }

        public static DateTime GetLatestTransactionDateInOneDay(DateTime businessDate)
        {
            return GetLatestTransactionDateInOneDay_Scalar(businessDate);
        }

        /// <summary>
        /// Returns 0 both when the query yields nothing and when DataHelper.HandleException
        /// swallows an error.
        /// </summary>
        public static decimal GetReading_Scalar(DateTime businessDate, int dayToGoBack, IDbTransaction transaction)
        {
            decimal result = 0.0M;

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
                // The target day is businessDate minus dayToGoBack days, so day 10 with
                // dayToGoBack 1 gives day 9. The reading is that day's grandttl total minus the
                // cumulative discttl total for every day up to and including it. If either SUM
                // finds no rows, it is NULL, the subtraction yields NULL, and the method returns
                // 0.
                string cmdText = @"DECLARE @ReadingValue money
SELECT @ReadingValue = sum(isnull(grandTotal,0)) from grandttl where busidate = dateadd(d, -1 * @DayToGoBack, @BusinessDate)
SELECT @ReadingValue = (@ReadingValue - sum(total) ) from discttl where busidate <= dateadd(d, -1 * @DayToGoBack, @BusinessDate)
SELECT @ReadingValue
";

                IDbCommand cmd = DataHelper.CreateCommand(cmdText, conn, CommandType.Text, transaction);
                cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDate)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@DayToGoBack", SqlDbType.Int, DataHelper.ParameterDbValue(dayToGoBack)));

                object val = cmd.ExecuteScalar();
                // The value is unboxed directly as Decimal, the type SqlClient returns for money.
                result = val == null || val == DBNull.Value ? 0.0M : (Decimal)val;
            }
            catch (Exception ex)
            {
                if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
                // Only a connection this method opened is closed; a transaction's connection stays
                // open for the caller.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
            }

            return result;
        }

        public static decimal GetReading_Scalar(DateTime businessDate, int dayToGoBack)
        {
            return GetReading_Scalar(businessDate, dayToGoBack, null);
        }

        /// <summary>
        /// GetCashierDeletionBefore_Reader - salesttl 
        /// </summary>
        public static IDataReader GetCashierDeletionBefore_Reader(DateTime businessDate, IDbTransaction transaction)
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

                //Retrieve the BusinessDay,CashierId,and voiding totals for each employee from the SalesTTL
                //where the business day matches
                string cmdText = @"SELECT
    st.busidate BusinessDay,
    st.empl CashierId,
    e.name1 CashierName,
    ABS(SUM(ISNULL(tVoid, 0) - ISNULL(stVoid, 0))) AS Amount,
    ABS(SUM(ISNULL(cVoid, 0) - ISNULL(scVoid, 0))) AS Count,
    ABS(SUM(ISNULL(tmgrVoid, 0) - ISNULL(stmgrVoid, 0))) AS MgrAmount,
    ABS(SUM(ISNULL(cmgrVoid, 0) - ISNULL(scmgrVoid, 0))) AS MgrCount
FROM salesttl st
JOIN empldef e
    ON e.id = st.empl
WHERE busidate = @BusinessDate
 AND NOT EXISTS(
      SELECT * FROM tbMxTransaction
      WHERE TransactionType = 'DeletionBefore'
      AND BusinessDay = st.busidate
      AND TransactionId = st.empl
  )
GROUP BY busidate,st.empl,e.name1
";

                // The query above gives one row per cashier. Each figure is the absolute value of
                // the summed difference between a t-prefixed and an st-prefixed void column; one
                // row with tVoid 50 and stVoid 20 gives Amount 30. ISNULL turns missing values
                // into 0 so the row still counts in the sum. NOT EXISTS skips cashiers that
                // already have a DeletionBefore row in tbMxTransaction for that day, matched on
                // employee id as TransactionId.
                IDbCommand cmd = DataHelper.CreateCommand(cmdText, conn, CommandType.Text, transaction);
                cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDate)));
                
                CommandBehavior behavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behavior));
            }
            catch (Exception ex)
            {
                // An owned connection is closed before the handler decides whether to rethrow; if
                // it does not, the method falls through to return null.
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                if (DataHelper.HandleException(ex)) throw;
            }
            return null;
        }

        public static IDataReader GetCashierDeletionBefore_Reader(DateTime businessDate)
        {
            return GetCashierDeletionBefore_Reader(businessDate, null);
        }

        /// <summary>
        /// GetCashierDeletionAfter_Reader - salesttl
        /// </summary>
        public static IDataReader GetCashierDeletionAfter_Reader(DateTime businessDate, IDbTransaction transaction)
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

                //Retrieve the BusinessDay,CashierId,and voiding totals for each employee from the SalesTTL
                //where the business day matches
                string cmdText = @"SELECT
    st.busidate BusinessDay,
    st.empl CashierId,
    e.name1 CashierName,
    ABS(SUM(ISNULL(stVoid, 0))) AS Amount,
    ABS(SUM(ISNULL(scVoid, 0))) AS Count,
    ABS(SUM(ISNULL(stmgrVoid, 0))) AS MgrAmount,
    ABS(SUM(ISNULL(scmgrVoid, 0))) AS MgrCount
FROM salesttl st
JOIN empldef e
    ON e.id = st.empl
WHERE busidate = @BusinessDate
 AND NOT EXISTS(
      SELECT * FROM tbMxTransaction
      WHERE TransactionType = 'DeletionAfter'
      AND BusinessDay = st.busidate
      AND TransactionId = st.empl
  )
GROUP BY busidate,st.empl,e.name1
";

                // Unlike the DeletionBefore query, these figures are the absolute sums of the
                // st-prefixed columns alone, and the exclusion looks for a DeletionAfter row
                // instead. For example, stVoid values -5 and -10 give Amount 15.
                IDbCommand cmd = DataHelper.CreateCommand(cmdText, conn, CommandType.Text, transaction);
                cmd.Parameters.Add(DataHelper.CreateParameter("@BusinessDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDate)));

                CommandBehavior behavior = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behavior));
            }
            catch (Exception ex)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                if (DataHelper.HandleException(ex)) throw;
            }
            return null;
        }

        public static IDataReader GetCashierDeletionAfter_Reader(DateTime businessDate)
        {
            return GetCashierDeletionAfter_Reader(businessDate, null);
        }


        /// <summary>
        /// GetLatestTransactionDateInOneDay
        /// </summary>
        public static DateTime GetLatestTransactionDateInOneDay_Scalar(DateTime businessDate, IDbTransaction transaction)
        {
            // DateTime.MinValue stands for both "no closed check that day" and an error the
            // handler swallowed.
            DateTime result = DateTime.MinValue;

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
                // MAX returns NULL when no check joined to that date's transactions has a close
                // time, and that NULL becomes DateTime.MinValue below.
                string cmdText = @"SELECT
    MAX(c.chk_clsd_date_time)
FROM
  checks c JOIN
  transactions Trx on c.chk_seq = Trx.chk_seq
WHERE
  Trx.business_date = @businessDate
  AND chk_clsd_date_time is not null
";

                IDbCommand cmd = DataHelper.CreateCommand(cmdText, conn, CommandType.Text, transaction);
                cmd.Parameters.Add(DataHelper.CreateParameter("@businessDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(businessDate)));

                object val = cmd.ExecuteScalar();
                result = val == null || val == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(val);
            }
            catch (Exception ex)
            {
                if (DataHelper.HandleException(ex)) throw;
            }
            finally
            {
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
            }

            return result;
        }

        public static DateTime GetLatestTransactionDateInOneDay_Scalar(DateTime businessDate)
        {
            return GetLatestTransactionDateInOneDay_Scalar(businessDate, null);
        }
    }
}
