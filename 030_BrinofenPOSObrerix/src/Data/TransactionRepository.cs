using System;
using System.Data;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.Common.Data;

namespace Brinofen.POS.Obrerix.Data
{
    /// <summary>
    /// Static readers over the Transactions table. Connection ownership follows the same rule as
    /// SyncRepository: a connection is opened here only when no transaction is passed in.
    /// </summary>
    public class TransactionRepository
    {
        /// <summary>
        /// Returns a list of Transactions of type 'Sales'
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <returns></returns>
        public static TransactionList GetSalesTransaction(long chk_seq)
        {
            return new TransactionList(
                    TransactionRepository.GetSalesTransaction_Reader(chk_seq));
        }
        
        /// <summary>
        /// Returns a list of Transactions based on their day,type and recordSubType
        /// </summary>
        /// <param name="date"></param>
        /// <param name="type"></param>
        /// <param name="recordSubType"></param>
        /// <returns></returns>
        public static TransactionList GetTransactionsByDayAndType(DateTime date, string type, string recordSubType)
        {
            return new TransactionList(
                    TransactionRepository.GetTransactionsByDayAndType_Reader(date, type, recordSubType));
        }

        /// <summary>
        /// This function returns the tax, rounding and service charge totals
        /// of the sales transactions of a check.
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <returns></returns>
        public static IDataReader GetSalesTransaction_Reader(long chk_seq, IDbTransaction transaction)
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

                // This is a single aggregate row. If the check has no 'S' rows, SQL Server still
                // returns one row with NULL sums, not an empty result. Each tax column is wrapped
                // in ISNULL before adding, so one NULL column cannot turn the whole row's total to
                // NULL. For example, tax1=1.50 with tax2 NULL counts as 1.50.
                string cmdStr = @"SELECT
            SUM(isnull(tax1,0) + 
            isnull(tax2,0) + 
            isnull(tax3,0) + 
            isnull(tax4,0) + 
            isnull(tax5,0) + 
            isnull(tax6,0) + 
            isnull(tax7,0) + 
            isnull(tax8,0)) as TaxTotal,
            SUM(isnull(rounding,0)) as Rounding,
            SUM(isnull(autosvc, 0)) as ServiceCharge
        FROM Transactions
        WHERE chk_seq = @chk_seq AND type = 'S'
";
                IDbCommand command = DataHelper.CreateCommand(cmdStr, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@chk_seq", SqlDbType.BigInt
                                                        , DataHelper.ParameterDbValue(chk_seq)));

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
            // This is returned only when HandleException swallows an error.
            return null;
        }

        /// <summary>
        /// This function overloads the function above. It eliminates the need to have to pass null 
        /// through to a transaction.
        /// </summary>
        /// <param name="chk_seq"></param>
        /// <returns></returns>
        public static IDataReader GetSalesTransaction_Reader(long chk_seq)
        {
		    return GetSalesTransaction_Reader(chk_seq, null);
        }

        /// <summary>
        /// This function returns the transactions of a given type for a business day
        /// which haven't already been recorded as sent for the given recordSubType
        /// </summary>
        /// <param name="date"></param>
        /// <param name="type"></param>
        /// <param name="recordSubType"></param>
        /// <returns></returns>
        public static IDataReader GetTransactionsByDayAndType_Reader(DateTime date, string type, string recordSubType, IDbTransaction transaction)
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

                // The LEFT JOINs keep a transaction even when its employee, revenue center or PC
                // row is missing; RVCNum, ClerkId or RegisterId then come back NULL. The
                // sent-check uses end_time as PollDate, so a transaction whose end_time changes
                // after it was recorded will be returned again.
                string cmdStr = @"SELECT
    t.*,
    rvc.number RVCNum,
    e.number ClerkId,
    pc.number RegisterId    
FROM 
    Transactions t
    LEFT JOIN empldef e
        ON t.trans_emp_seq = e.id
    LEFT JOIN rvc
        ON t.rvc_seq = rvc.id
    LEFT JOIN pc
        ON t.pc_seq = pc.id
WHERE
    [type] = @type
    AND business_date = @date
    AND NOT EXISTS(
      SELECT 1 From tbMxTransaction
      WHERE TransactionType = @recordSubType
      AND TransactionId = t.trans_seq
      AND BusinessDay = @date
      AND PollDate = end_time
    )
";
                IDbCommand command = DataHelper.CreateCommand(cmdStr, conn, CommandType.Text, transaction);
                command.Parameters.Add(DataHelper.CreateParameter("@date", SqlDbType.DateTime
                                                        , DataHelper.ParameterDbValue(date)));
                command.Parameters.Add(DataHelper.CreateParameter("@type", SqlDbType.VarChar
                                                        , DataHelper.ParameterDbValue(type)));
                command.Parameters.Add(DataHelper.CreateParameter("@recordSubType", SqlDbType.VarChar
                                                        , DataHelper.ParameterDbValue(recordSubType)));
                                  
                // A reader opened without a transaction closes its own connection when the reader
                // is closed.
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
        /// <param name="type"></param>
        /// <param name="recordSubType"></param>
        /// <returns></returns>
        public static IDataReader GetTransactionsByDayAndType_Reader(DateTime date, string type, string recordSubType)
        {
            return GetTransactionsByDayAndType_Reader(date,type,recordSubType, null);
        }
    }
}
