using System;
using System.Data;
using System.Linq;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.Common.Data;
using Brinofen.POS.Obrerix.Data.Interface;

namespace Brinofen.POS.Obrerix.Data
{
    /// <summary>
    /// Reads checks and their status bits. The instance methods pass no transaction, so each call
    /// opens and closes its own connection.
    /// </summary>
    public class CheckRepository : ICheckRepository
    {
        /// <summary>
        /// Get a list of checks who has a chk_seq that matches the one passed in
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <returns></returns>
        public CheckList GetCheck(long chk_seq)
        {
            // 28 is passed as the overring status bit that becomes the IsOverringCheck column.
            return new CheckList(
                    CheckRepository.GetCheck_Reader(chk_seq, 28)
            );        
        }

        /// <summary>
        /// Get a list of checks who have a chk_clsd_date that matches the one passed in
        /// </summary>
        /// <param name="tradingDay"></param>
        /// <returns></returns>
        public CheckList GetClosedChecksByDay(DateTime tradingDay)
        {
            return new CheckList(
                    CheckRepository.GetClosedChecksByDay_Reader(tradingDay)
            );
        }
        
        /// <summary>
        /// Check the status bit on a check to see if it is on or off (e.g. Void or VoidReopened)
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <param name="statusBit"></param>
        /// <returns></returns>
        public bool CheckStatus(long chk_seq, int statusBit)
        {
            return CheckRepository.CheckStatus_Scalar(chk_seq,statusBit);
        }

        /// <summary>
        /// This Function gets all closed checks which haven't already been sent to Obrerix
        /// for a certain PosTime day.
        /// </summary>
        /// <param name="date"></param>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static IDataReader GetClosedChecksByDay_Reader(DateTime date, IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // A check belongs to the latest business_date among its transactions, so a check
                // with transactions on two days is listed only on the later day. Checks with no
                // transactions drop out of the inner join. Only closed checks (chk_clsd_date_time
                // not null) that are not yet recorded as 'Sales' for that day are returned,
                // ordered by chk_seq.
                string cmdStr = @"SELECT
    *
FROM
  checks c JOIN
  (
    SELECT chk_seq,MAX(business_date) as business_date
    FROM transactions
    GROUP BY chk_seq
  ) Trx on c.chk_seq = Trx.chk_seq
WHERE
  Trx.business_date = @date
  AND chk_clsd_date_time is not null
  AND NOT EXISTS(
      SELECT 1 From tbMxTransaction
      WHERE TransactionType = 'Sales'
      AND BusinessDay = Trx.business_date
      AND TransactionId = c.chk_seq
  )
ORDER by c.chk_seq
";
                IDbCommand command = DataHelper.CreateCommand(cmdStr, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@date", SqlDbType.DateTime
                                                        , DataHelper.ParameterDbValue(date)));

                // Without a transaction, closing the reader also closes the connection opened
                // above.
                CommandBehavior b = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(command.ExecuteReader(b));
            }
            catch (Exception rethrow)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                if (DataHelper.HandleException(rethrow))
                    throw;
            }
            return null;
        }

        /// <summary>
        /// This function overloads the function above. It eliminates the need to have to pass null 
        /// through to a transaction.
        /// </summary>
        /// <param name="date"></param>
        /// <returns></returns>
        public static IDataReader GetClosedChecksByDay_Reader(DateTime date)
        {
            return GetClosedChecksByDay_Reader(date, null);
        }

        /// <summary>
        /// This function returns all checks (there should be only one) with a certain chk_seq
        /// It also joins with different tables to get as much information it can from it.
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static IDataReader GetCheck_Reader(long chk_seq, int overringStatusBit , IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // These are inner joins to trans_type and to the transaction subquery, so a check
                // with no trans_type row or no transactions returns no rows at all. The LEFT JOINs
                // only leave the employee, RVC and PC numbers NULL when those rows are missing.
                string cmdStr = @"SELECT
  c.*,
  tt.name1 ServiceType,
  rvc.number RVCNum,
  e.number ClerkId,
  pc.number RegisterId,
  Trx.BusinessDay,
  dbo.udf_IsBit(c.status, @OverringStatusBit) IsOverringCheck
FROM
  checks c
  JOIN trans_type tt ON tt.id = c.trans_type_seq
  JOIN
  (
    SELECT chk_seq,MAX(business_date) as BusinessDay
    FROM transactions
    WHERE chk_seq = @chk_seq
    GROUP BY chk_seq
  ) Trx on c.chk_seq = Trx.chk_seq
  LEFT JOIN empldef e on c.emp_seq = e.id
  LEFT JOIN rvc ON c.rvc_seq = rvc.id
  LEFT JOIN pc on c.pc_seq = pc.id  
WHERE
  c.chk_seq = @chk_seq
";
                IDbCommand command = DataHelper.CreateCommand(cmdStr, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.BigInt
                                                        , DataHelper.ParameterDbValue(chk_seq)));
                // This is the bit that udf_IsBit tests on c.status to produce IsOverringCheck.
                command.Parameters.Add(DataHelper.CreateParameter("@OverringStatusBit", SqlDbType.Int
                                                            , DataHelper.ParameterDbValue(overringStatusBit)));


                
                CommandBehavior b = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(command.ExecuteReader(b));
            }
            catch (Exception rethrow)
            {
                if (transaction == null)
                    DataHelper.CloseConnection(conn);
                if (DataHelper.HandleException(rethrow))
                    throw;
            }
            return null;
        }

        /// <summary>
        /// This function overloads the function above. It eliminates the need to have to pass null 
        /// through to a transaction.
        /// It also joins with different tables to get as much information it can from it.
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <returns></returns>
        public static IDataReader GetCheck_Reader(long chk_seq, int overringStatusBit)
        {
            return GetCheck_Reader(chk_seq, overringStatusBit, null);
        }

        /// <summary>
        /// Check the if a given check has a (statusBit) set on. 
        /// Statutus bits are special settings of a check that 
        /// represents the type of check it is. E.g Void, Refund, Paid out...
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <param name="statusBit"></param>
        /// <param name="transaction"></param>
        /// <returns></returns>
        public static bool CheckStatus_Scalar(long chk_seq, int statusBit, IDbTransaction transaction)
        {
            Boolean returnValue = false;
            IDbConnection connection = null;
            try
            {
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection(Brinofen.POS.Obrerix.ObrerixConfiguration.ObrerixConnectionString);
                    connection.Open();
                }
                else
                    connection = transaction.Connection;

                // A chk_seq that does not exist gives no row, so ExecuteScalar returns null.
                string sql = @"SELECT
    dbo.udf_IsBit(status, @statusBit)
FROM Checks
WHERE chk_seq = @chk_seq
";
                // set up the command with the given sql and connection
                IDbCommand cmd = DataHelper.CreateCommand(sql, connection, CommandType.Text, transaction);

                // add the parameters				
                cmd.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.BigInt
                                                        , DataHelper.ParameterDbValue(chk_seq)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@statusBit", SqlDbType.Int
                                                        , DataHelper.ParameterDbValue(statusBit)));

                // exec & close
                object returnObj = cmd.ExecuteScalar();
                // A missing check, a NULL result, or a swallowed error all come back as false. The
                // cast assumes udf_IsBit returns a SQL bit, which arrives as a Boolean.
                returnValue = (returnObj != null && returnObj != DBNull.Value && (Boolean)returnObj);
            }
            catch (Exception rethrow)
            {
                if (DataHelper.HandleException(rethrow))
                    throw;
            }
            finally
            {
                // A connection that belongs to the caller's transaction is left open.
                if (transaction == null)
                    DataHelper.CloseConnection(connection);
            }

            return returnValue;
        }

        /// <summary>
        /// Check the if a given check has a (statusBit) set on. 
        /// Statutus bits are special settings of a check that 
        /// represents the type of check it is. E.g Void, Refund, Paid out...
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <param name="statusBit"></param>
        /// <returns></returns>
        public static bool CheckStatus_Scalar(long chk_seq, int statusBit)
        {
            return CheckStatus_Scalar(chk_seq, statusBit, null);
        }
    }
}
