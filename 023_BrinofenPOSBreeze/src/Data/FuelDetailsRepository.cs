/*
 * Reads the fuel detail rows for one date that have no matching transaction record of the given
 * type, and returns them through a data reader. A caller can pass a transaction to reuse its
 * connection. Otherwise a new connection is opened, and it closes when the underlying reader
 * closes. The two-argument overload runs the same query without a transaction.
 */
using Brinofen.Common.Data;
using System;
using System.Data;
using System.Data.SqlClient;



namespace Brinofen.POS.Breeze.Data
{
    public class FuelDetailsRepository
    {

        public static IDataReader GetFuelDetails_Reader( DateTime date, string recordType, IDbTransaction transaction)
        {

            IDbConnection connection = null;

            try
            {
                // Without a transaction, this method opens and owns a new connection. With one, it
                // borrows the transaction's connection, which must not be closed here.
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // The left join plus "mx.ID IS NULL" keeps only fuel rows with no transaction row
                // matching on date, time, POS, shift, operator, sequence number and record type.
                IDbCommand command = DataHelper.CreateCommand(
                    @"Select      FuelDetails.[Site]      ,FuelDetails.[Date]      ,FuelDetails.[Time]      ,FuelDetails.[POSId]      ,FuelDetails.[Shift]      ,FuelDetails.[Operator] as operatorID      ,FuelDetails.[SequenceNumber]      ,[Event] as EventType      ,[Flag]      ,[ResetInit]      ,[ResetSeq]      ,[Prod]      ,[Test]      ,[Price]      From FuelDetails      left join tbMxDEMTransaction mx      on FuelDetails.Date = mx.Date      and FuelDetails.Time = mx.Time      and FuelDetails.POSId = mx.POSId      and FuelDetails.Shift = mx.Shift      and FuelDetails.Operator = mx.OperatorID      and FuelDetails.SequenceNumber = mx.[ID]      and mx.Type = @RecordType       and FuelDetails.Date=@Date      where      mx.ID IS NULL      and FuelDetails.Date=@Date", connection, CommandType.Text, transaction);
                  
                command.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                command.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

                // CloseConnection passes the owned connection to the reader, while a borrowed
                // transaction connection stays open.
                CommandBehavior options = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(options));

            }
            catch (Exception ex)
            {
                // On failure, only a connection opened by this method is closed.
                if (transaction == null && connection != null)
                {
                    connection.Close();
                }
                // When HandleException returns false, the error is swallowed and null is returned,
                // so callers must check for null.
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            return null;
        }


        public static IDataReader GetFuelDetails_Reader( DateTime date, string recordType)
        {
            return GetFuelDetails_Reader(date, recordType, null);
        }
    }
}
