/*
 * Loads the TankDips rows recorded on one date that have no tbMxDEMTransaction marker of the given
 * record type, and wraps them in a TankDipsList. GetTankDipsList uses the two-argument reader
 * overload, which passes a null transaction, so the core overload opens a connection itself.
 * Callers holding a transaction can use the three-argument overload instead, and the query then
 * runs on that transaction's connection. In both cases the result is a live reader, and a
 * self-opened connection stays open until that reader is closed.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class TankDipsRepository : ITankDipsRepository
    {
        /// <summary>
		/// <para>Retrieve all TankDips records from the TankDips 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.TankDipsList"></see> Breeze.TankDipsList</term>	 <description>Returns TankDipsList object containing item from TankDips table</description></item></list>        /// </summary>
        public TankDipsList GetTankDipsList(System.DateTime date, string recordType)
        {
            // A null reader comes from an exception that HandleException did not rethrow, and it
            // is returned as a null list.
            IDataReader reader = GetTankDips_Reader(date, recordType);
            if (reader == null) return null;
            return new TankDipsList(reader);

        }

          ///<summary>
        ///<para>Returns TankDips records based on where clause.</para>
        ///</summary>
        public static IDataReader GetTankDips_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
        {
            IDbConnection idbcon = null;
            try
            {
                if (transaction == null)
                {
                    idbcon = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    idbcon.Open();
                }
                else
                {
                    idbcon = transaction.Connection;
                }

                // Each row carries ten Dip and Prod column pairs, Dip1 with Prod1 through Dip10
                // with Prod10, and Operator is aliased to OperatorID. A row is excluded when a
                // marker matches its Date, Time, POSId, Shift, Operator and SequenceNumber with a
                // Type equal to recordType. Example: row 8 with marker ID 8 and Type equal to
                // recordType is skipped, while the same marker under a different Type leaves row 8
                // in the result.
                const string sql = @"Select
                      TankDips.[Site]
                      ,TankDips.[Date]
                      ,TankDips.[Time]
                      ,TankDips.[POSId]
                      ,TankDips.[Shift]
                      ,TankDips.[Operator] as OperatorID
                      ,TankDips.[SequenceNumber]
                      ,[Dip1]
                      ,[Prod1]
                      ,[Dip2]
                      ,[Prod2]
                      ,[Dip3]
                      ,[Prod3]
                      ,[Dip4]
                      ,[Prod4]
                      ,[Dip5]
                      ,[Prod5]
                      ,[Dip6]
                      ,[Prod6]
                      ,[Dip7]
                      ,[Prod7]
                      ,[Dip8]
                      ,[Prod8]
                      ,[Dip9]
                      ,[Prod9]
                      ,[Dip10]
                      ,[Prod10]
                      From [TankDips]
                      left join tbMxDEMTransaction mx
                      on TankDips.Date = mx.Date
                      and TankDips.Time = mx.Time
                      and TankDips.POSId = mx.POSId
                      and TankDips.Shift = mx.Shift
                      and TankDips.Operator = mx.OperatorID
                      and TankDips.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType 
                      and TankDips.Date=@Date
                      where
                      mx.ID IS NULL
                      and TankDips.Date=@Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                // Equality on a DateTime parameter means the time part of date must also match the
                // stored Date value.
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType))); 

                CommandBehavior cb;
                // CloseConnection hands the self-opened connection to the reader, so closing the
                // reader closes it. With a transaction, Default keeps the caller's connection
                // open.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // If opening the connection, building the command or executing it throws, a
                // connection this method opened is closed here. The caller's transaction
                // connection is left alone.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                // When HandleException returns false, execution continues to the null return
                // below.
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        public static IDataReader GetTankDips_Reader(System.DateTime date, System.String recordType)
        {
            // This overload passes a null transaction, so each call opens its own connection.
            return GetTankDips_Reader(date, recordType, null);
        }

	}
}
