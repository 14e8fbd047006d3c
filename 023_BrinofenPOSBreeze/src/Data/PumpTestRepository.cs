/*
 * Reads one date's pump test records, with pump, hose, tank, grade, quantity, price and value.
 * Records already matched by a tbMxDEMTransaction row of the given record type are left out.
 * GetPumpTestList wraps the reader from the static method in a PumpTestList. The static method
 * either opens its own connection or runs inside a caller's transaction.
 */
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;
using System;
using System.Data;

namespace Brinofen.POS.Breeze.Data
{
    public class PumpTestRepository : IPumpTestRepository
    {
        /// <summary>
        /// Calls GetPumpTestReadings_Reader without a transaction; null means an error was handled
        /// without rethrowing.
        /// </summary>
        public PumpTestList GetPumpTestList(DateTime date, string recordType)
        {
            IDataReader idr = GetPumpTestReadings_Reader(date, recordType);
            if (idr == null) return null;
            return new PumpTestList(idr);
        }

        public static IDataReader GetPumpTestReadings_Reader(DateTime date, string recordType, IDbTransaction transaction)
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

                // A row drops out once tbMxDEMTransaction holds a row of @RecordType with the same
                // date, time, POS, shift and operator and an ID equal to its SequenceNumber.
                IDbCommand cmd = DataHelper.CreateCommand(@"Select
      PumpTest.[Site]
      ,PumpTest.[Date]
      ,PumpTest.[Time]
      ,PumpTest.[POSId]
      ,PumpTest.[Shift]
      ,PumpTest.[Operator] as operatorID
      ,PumpTest.[SequenceNumber]
      ,[PumpNo]
      ,[Hose]
      ,[Tank]
      ,[Grade]
      ,[Quantity]
      ,[Price]
      ,[Value]
      From PumpTest
      left join tbMxDEMTransaction mx 
      on PumpTest.Date = mx.Date
      and PumpTest.Time = mx.Time
      and PumpTest.POSId = mx.POSId
      and PumpTest.Shift = mx.Shift
      and PumpTest.Operator = mx.OperatorID
      and PumpTest.SequenceNumber = mx.[ID]
      and mx.Type = @RecordType
      and PumpTest.Date=@Date
      where
      mx.ID IS NULL
      and PumpTest.Date=@Date",
                    conn, CommandType.Text, transaction);

                cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

                // A null transaction gives CloseConnection, so the reader owns the new connection.
                CommandBehavior behaviour = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behaviour));
            }
            catch (Exception ex)
            {
                // Only a connection opened here is closed before HandleException decides whether
                // to rethrow.
                if (transaction == null && conn != null)
                    conn.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }

            return null;
        }

        public static IDataReader GetPumpTestReadings_Reader(DateTime date, string recordType)
        {
            return GetPumpTestReadings_Reader(date, recordType, null);
        }
    }
}
