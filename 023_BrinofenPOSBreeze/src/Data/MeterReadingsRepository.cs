/*
 * Reads meter reading rows and new meter rows for one date that have no marker in
 * tbMxDEMTransaction under a given record type, and returns each set either as a reader or as a
 * list object built from it. Each list method calls a two-argument reader method, which forwards
 * to the transaction-aware overload with a null transaction. That overload opens its own
 * connection when no transaction is given and otherwise uses the transaction's connection. It
 * returns a reader whose closing also closes a private connection. tbMxDEMTransaction must already
 * exist, since both queries join to it.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
	public class MeterReadingsRepository : IMeterReadingsRepository
	{
		/// <summary>
		/// Yields null instead of a list when the reader call returned null after a swallowed
		/// error.
		/// </summary>
		public MeterReadingList GetMeterReadingsList(DateTime date, string recordType)
		{
			IDataReader reader = MeterReadingsRepository.GetMeterReadings_Reader(date, recordType);
			if (reader == null)
				return null;

			return new MeterReadingList(reader);
		}

        public NewMetersList GetNewMetersList(DateTime queryDate, string recordType)
        {
            IDataReader reader = MeterReadingsRepository.GetNewMeterReadings_Reader(queryDate, recordType);
            if (reader == null)
                return null;

            return new NewMetersList(reader);
        }

		public static IDataReader GetMeterReadings_Reader(DateTime date, string recordType, IDbTransaction transaction)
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
				{
					conn = transaction.Connection;
				}

				// The mx.ID IS NULL filter removes readings whose Date, Time, POSId, Shift,
				// Operator and SequenceNumber match a tbMxDEMTransaction row of type @RecordType.
				// For example, once a marker with ID 7 and the same other keys is inserted, the
				// reading with SequenceNumber 7 is no longer returned for that type, though it
				// still is for any other type.
				IDbCommand cmd = DataHelper.CreateCommand
				("Select " +
				"     MeterReadings.[Site]" +
				"     ,MeterReadings.[Date]" +
				"     ,MeterReadings.[Time]" +
				"     ,MeterReadings.[POSId]" +
				"     ,MeterReadings.[Shift]" +
				"     ,MeterReadings.[Operator] as operatorID" +
				"     ,MeterReadings.[SequenceNumber]" +
				"     ,[Group]" +
				"     ,[Meter1]" +
				"     ,[Prod1]" +
				"     ,[Meter2]" +
				"     ,[Prod2]" +
				"     ,[Meter3]" +
				"     ,[Prod3]" +
				"     ,[Meter4]" +
				"     ,[Prod4]" +
				"     ,[Meter5]" +
				"     ,[Prod5]" +
				"     ,[Meter6]" +
				"     ,[Prod6]" +
				"     ,[Meter7]" +
				"     ,[Prod7]" +
				"     ,[Meter8]" +
				"     ,[Prod8]" +
				"     ,[Meter9]" +
				"     ,[Prod9]" +
				"     ,[Meter10]" +
				"     ,[Prod10]" +
				"     ,[Meter11]" +
				"     ,[Prod11]" +
				"     ,[Meter12]" +
				"     ,[Prod12]" +
				"     ,[Meter13]" +
				"     ,[Prod13]" +
				"     ,[Meter14]" +
				"     ,[Prod14]" +
				"     ,[Meter15]" +
				"     ,[Prod15]" +
				"     ,[Meter16]" +
				"     ,[Prod16]" +
				"     ,[Meter17]" +
				"     ,[Prod17]" +
				"     ,[Meter18]" +
				"     ,[Prod18]" +
				"     ,[Meter19]" +
				"     ,[Prod19]" +
				"     ,[Meter20]" +
				"     ,[Prod20]" +
				"     ,[Meter21]" +
				"     ,[Prod21]" +
				"     ,[Meter22]" +
				"     ,[Prod22]" +
				"     ,[Meter23]" +
				"     ,[Prod23]" +
				"     ,[Meter24]" +
				"     ,[Prod24]" +
				"     From MeterReadings " +
				"     left join tbMxDEMTransaction mx " +
				"     on MeterReadings.Date = mx.Date " +
				"     and MeterReadings.Time = mx.Time " +
				"     and MeterReadings.POSId = mx.POSId " +
				"     and MeterReadings.Shift = mx.Shift " +
				"     and MeterReadings.Operator = mx.OperatorID " +
				"     and MeterReadings.SequenceNumber = mx.[ID] " +
				"     and mx.Type = @RecordType " +
				"      and MeterReadings.Date=@Date " +
				"     where " +
				"     mx.ID IS NULL " +
				"     and MeterReadings.Date=@Date",
				conn, CommandType.Text, transaction);
				cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

				// CloseConnection is used only for a connection opened here, so closing the reader
				// releases it; under a transaction the caller keeps ownership of the connection.
				CommandBehavior options = (transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default;
				return new MxDataReader(cmd.ExecuteReader(options));
			}
			catch (Exception ex)
			{
				// Closes a connection opened here before HandleException decides whether to
				// rethrow, since no reader exists yet to close it.
				if (transaction == null && conn != null)
				{
					conn.Close();
				}
				if (DataHelper.HandleException(ex))
				{
					throw;
				}
			}
			// Only reached when HandleException returns false; the connection opened above has
			// already been closed in the catch block.
			return null;
		}

		public static IDataReader GetMeterReadings_Reader(DateTime date, string recordType)
		{
			return MeterReadingsRepository.GetMeterReadings_Reader(date, recordType, null);
		}

        public static IDataReader GetNewMeterReadings_Reader(DateTime queryDate, string recordType, IDbTransaction transaction)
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
                {
                    conn = transaction.Connection;
                }

                // This join matches markers on Date, Time, POSId, Operator and SequenceNumber plus
                // @RecordType. NewMeters rows with a matching marker are filtered out by mx.ID IS
                // NULL, and the rest for @QueryDate are returned.
                IDbCommand cmd = DataHelper.CreateCommand
                   ("Select NewMeters.Site,NewMeters.Date,NewMeters.Time,NewMeters.POSId" +
                    "      ,NewMeters.Shift,NewMeters.[Operator] as OperatorID" +
                    "      ,NewMeters.SequenceNumber, NewMeters.TradeDate,NewMeters.Pump" +
                    "      ,NewMeters.[Group],NewMeters.Grade,NewMeters.Tank,NewMeters.Hose" +
                    "      , NewMeters.Meter,NewMeters.Tote,NewMeters.Type,NewMeters.ImportDate" +
                    "      From NewMeters" +
                    "      left join tbMxDEMTransaction mx" +
                    "      on NewMeters.Date = mx.Date" +
                    "      and NewMeters.Time = mx.Time" +
                    "      and NewMeters.POSId = mx.POSId" +
                    "      and NewMeters.Operator = mx.OperatorID" +
                    "      and NewMeters.SequenceNumber = mx.[ID]" +
                    "      and mx.Type = @RecordType " +
                    "      and NewMeters.Date=@QueryDate" +
                    "      where mx.ID IS NULL" +
                    "      and NewMeters.Date=@QueryDate",
                  conn, CommandType.Text, transaction);

                cmd.Parameters.Add(DataHelper.CreateParameter("@QueryDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(queryDate)));
                // The 20-character size matches the nvarchar(20) Type column that CreateTable
                // defines in tbMxDEMTransaction.
                cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

                CommandBehavior options = (transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(options));
            }
            catch (Exception ex)
            {
                if (transaction == null && conn != null)
                {
                    conn.Close();
                }
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            // A null here reaches GetNewMetersList, which passes it on to its caller instead of
            // building a list.
            return null;
        }

        public static IDataReader GetNewMeterReadings_Reader(DateTime queryDate, string recordType)
        {
            return MeterReadingsRepository.GetNewMeterReadings_Reader(queryDate, recordType, null);
        }

	}
}
