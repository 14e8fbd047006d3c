/*
 * Reads the fuel delivery rows for one date that have no marker in tbMxDEMTransaction under a
 * given record type, and returns them as a forward-only reader or as a FuelDeliveryList built from
 * it. GetFuelDeliveryList calls the two-argument reader method, which forwards to the
 * transaction-aware overload with no transaction. That overload then opens its own connection and
 * hands the closing of it to the reader.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
	public class FuelDeliveryRepository : IFuelDeliveryRepository
	{
		/// <summary>
		/// Returns null when the reader method swallowed an error, so callers must check for null
		/// before using the list.
		/// </summary>
		public FuelDeliveryList GetFuelDeliveryList(DateTime date, string recordType)
		{
			IDataReader reader = FuelDeliveryRepository.GetFuelDelivery_Reader(date, recordType);
			if(reader == null)
				return null;

			return new FuelDeliveryList(reader);
		}

		public static IDataReader GetFuelDelivery_Reader(DateTime date, string recordType, IDbTransaction transaction)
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

				// The left join pairs each delivery with a marker row that has the same Date,
				// Time, POSId, Shift, Operator, SequenceNumber and @RecordType. The mx.ID IS NULL
				// filter then keeps only deliveries with no such marker, so rows recorded through
				// MxDEMTransactionRepository.Insert drop out of later reads for that type.
				IDbCommand cmd = DataHelper.CreateCommand
				("Select " +
				"     FuelDelivery.[Site]" +
				"     ,FuelDelivery.[Date]" +
				"     ,FuelDelivery.[Time]" +
				"     ,FuelDelivery.[POSId]" +
				"     ,FuelDelivery.[Shift]" +
				"     ,FuelDelivery.[Operator] as operatorID" +
				"     ,FuelDelivery.[SequenceNumber]" +
				"     ,[Tank1]" +
				"     ,[Comp1]" +
				"     ,[Fuel1]" +
				"     ,[Cost1]" +
				"     ,[Qty1]" +
				"     ,[Tank2]" +
				"     ,[Comp2]" +
				"     ,[Fuel2]" +
				"     ,[Cost2]" +
				"     ,[Qty2]" +
				"     ,[Tank3]" +
				"     ,[Comp3]" +
				"     ,[Fuel3]" +
				"     ,[Cost3]" +
				"     ,[Qty3]" +
				"     ,[Tank4]" +
				"     ,[Comp4]" +
				"     ,[Fuel4]" +
				"     ,[Cost4]" +
				"     ,[Qty4]" +
				"     ,[InvoiceNum]" +
				"     ,[DocketNum]" +
				"     ,[DocketDate]" +
				"     ,[Supplier]" +
				"     ,[TaxCode]" +
				"     From FuelDelivery " +
				"     left join tbMxDEMTransaction mx " +
				"     on FuelDelivery.Date = mx.Date " +
				"     and FuelDelivery.Time = mx.Time " +
				"     and FuelDelivery.POSId = mx.POSId " +
				"     and FuelDelivery.Shift = mx.Shift " +
				"     and FuelDelivery.Operator = mx.OperatorID " +
				"     and FuelDelivery.SequenceNumber = mx.[ID] " +
				"     and mx.Type = @RecordType " +
				"      and FuelDelivery.Date=@Date " +
				"     where " +
				"     mx.ID IS NULL " +
				"     and FuelDelivery.Date=@Date",
				conn, CommandType.Text, transaction);
				cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

				// With a private connection, CloseConnection ties the connection's lifetime to the
				// reader, so the caller must close the returned reader; under a transaction the
				// caller's connection stays open.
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
			// Reached only when the exception was swallowed; an opened private connection has
			// already been closed in the catch block.
			return null;
		}

		public static IDataReader GetFuelDelivery_Reader(DateTime date, string recordType)
		{
			return FuelDeliveryRepository.GetFuelDelivery_Reader(date, recordType, null);
		}
	}
}
