/*
 * Maintains tbMxDEMTransaction, the table of marker rows that the fuel delivery, meter reading and
 * new meter queries left-join against to skip rows already recorded for a type. CreateTable builds
 * the table when it is absent, Insert adds one marker per processed source row, and PurgeOldData
 * deletes old markers. Each static method either opens and closes its own connection or runs on a
 * caller's transaction and leaves that connection open. CreateSchema has to run before the other
 * calls and before the reader queries, since they all need the table.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
	public class MxDEMTransactionRepository : IMxDEMTransactionRepository
	{
		public void CreateSchema()
		{
			MxDEMTransactionRepository.CreateTable();
		}

		/// <summary>
		/// Maps the affected-row count from Insert to a flag: one inserted row gives true, while a
		/// swallowed error leaves the count at 0 and gives false.
		/// </summary>
		public bool InsertRecord(string type, int iD, DateTime date, DateTime time, int posId, short shift, short operatorID)
		{
			int ret = Insert(type, iD, date, time, posId, shift, operatorID);
			if (ret <= 0)
			{
				return false;
			}
			return true;
		}
		
		public static int CreateTable(IDbTransaction transaction)
		{
			int ret = 0;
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

				// The first branch creates the table with a unique clustered key over every
				// identifying column, so a second marker with the same ID, Type, Date, Time,
				// POSId, Shift and OperatorID is rejected. When the table already exists, the
				// second branch only drops a TradeDate column if one is present, so running this
				// again leaves an existing table otherwise unchanged.
				ret = DataHelper.CreateCommand
				("IF NOT EXISTS (SELECT * FROM [dbo].[sysobjects] WHERE id = object_id(N'[dbo].[tbMxDEMTransaction]')) " +
				" BEGIN " +
				" CREATE TABLE [dbo].[tbMxDEMTransaction]( " +
				" [MxDEMTransactionID] [int] IDENTITY (1, 1) NOT NULL, " +
				" [ID] [int] NOT NULL, " +
				" [Type] nvarchar(20) NOT NULL, " +
				" [Date] [datetime] NOT NULL, " +
				" [Time] [datetime] NOT NULL, " +
				" [POSId] [int] NOT NULL, " +
				" [Shift] [smallint] NOT NULL, " +
				" [OperatorID] [smallint] NOT NULL, " +
				" [DateAdded] [datetime] NOT NULL, " +
				" CONSTRAINT [tbMxDEMTransaction_Unique] UNIQUE CLUSTERED " +
				" ( " +
					" [ID] ASC, " +
					" [Type] ASC, " +
					" [Date] ASC, " +
					" [Time] ASC, " +
					" [POSId] ASC, " +
					" [Shift] ASC, " +
					" [OperatorID] ASC " +
				" ) " +
				" ) " +
				" END " +
				" ELSE " +
				" BEGIN " +
				" IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'tbMxDEMTransaction' AND COLUMN_NAME = 'TradeDate')" +
				" BEGIN" +
				" ALTER TABLE [dbo].[tbMxDEMTransaction] DROP COLUMN TradeDate" +
				" END" +
				" END",
				conn, CommandType.Text, transaction).ExecuteNonQuery();

			}
			catch (Exception ex)
			{
				if (DataHelper.HandleException(ex))
				{
					throw;
				}
			}
			finally
			{
				// Only a connection opened in this method is closed; a transaction's connection
				// belongs to the caller.
				if (transaction == null)
				{
					DataHelper.CloseConnection(conn);
				}
			}
			return ret;
		}

		public static int CreateTable()
		{
			return CreateTable(null);
		}

		public static int Insert(string type, int iD, DateTime date, DateTime time, int posId, short shift, short operatorID, IDbTransaction transaction)
		{
			int ret = 0;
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

				// DateAdded is set from the server clock by GetDate(), not from the date
				// arguments, and PurgeOldData compares against it.
				IDbCommand cmd = DataHelper.CreateCommand
				("insert into tbMxDEMTransaction([ID],[Type],[Date],[Time],[POSId],[Shift],[OperatorID],[DateAdded]) " +
				"values (@ID, @Type, @Date, @Time, @PosId, @Shift, @OperatorID, GetDate())",
				conn, CommandType.Text, transaction);
				cmd.Parameters.Add(DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(type)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@ID", SqlDbType.Int, DataHelper.ParameterDbValue(iD)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@Time", SqlDbType.DateTime, DataHelper.ParameterDbValue(time)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@PosId", SqlDbType.Int, DataHelper.ParameterDbValue(posId)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@Shift", SqlDbType.SmallInt, DataHelper.ParameterDbValue(shift)));
				cmd.Parameters.Add(DataHelper.CreateParameter("@OperatorID", SqlDbType.SmallInt, DataHelper.ParameterDbValue(operatorID)));
				// A duplicate of an existing key violates tbMxDEMTransaction_Unique and throws; if
				// HandleException swallows the error, ret stays 0.
				ret = cmd.ExecuteNonQuery();
			}
			catch (Exception ex)
			{
				if (DataHelper.HandleException(ex))
				{
					throw;
				}
			}
			finally
			{
				if (transaction == null)
				{
					DataHelper.CloseConnection(conn);
				}
			}
			return ret;
		}

		public static int Insert(string type, int iD, DateTime date, DateTime time, int posId, short shift, short operatorID)
		{
			return MxDEMTransactionRepository.Insert(type, iD, date, time, posId, shift, operatorID, null);
		}

		public static int PurgeOldData(DateTime deletionDate, IDbTransaction transaction)
		{
			int ret = 0;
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

				// A marker is removed only when both its Date and its DateAdded are before
				// deletionDate. For example, a marker with an old Date but a DateAdded after
				// deletionDate is kept until a later purge with a later cutoff.
				IDbCommand cmd = DataHelper.CreateCommand
				("delete from tbMxDEMTransaction where Date<@DeletionDate and DateAdded<@DeletionDate",
				conn, CommandType.Text, transaction);
				cmd.Parameters.Add(DataHelper.CreateParameter("@DeletionDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(deletionDate)));
				ret = cmd.ExecuteNonQuery();
			}
			catch (Exception ex)
			{
				if (DataHelper.HandleException(ex))
				{
					throw;
				}
			}
			finally
			{
				if (transaction == null)
				{
					DataHelper.CloseConnection(conn);
				}
			}
			return ret;
		}

		public static int PurgeOldData(DateTime deletionDate)
		{
			return PurgeOldData(deletionDate, null);
		}
		
	}
}
