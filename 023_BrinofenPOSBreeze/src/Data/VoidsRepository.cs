/*
 * Returns the Voids lines for one date that have no tbMxDEMTransaction marker of the requested
 * record type, either as a reader or packed into a VoidsList. GetVoidsList calls the two-argument
 * overload, which passes a null transaction, so the core overload opens its own connection. The
 * core overload can also run inside a caller's transaction on that transaction's connection. The
 * consumer must close the returned reader, because for a self-opened connection that also closes
 * the connection.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class VoidsRepository : IVoidsRepository
    {
        /// <summary>
		/// <para>Retrieve all Voids records from the Voids 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.VoidsList"></see> Breeze.VoidsList</term>	 <description>Returns VoidsList object containing item from Voids table</description></item></list>        /// </summary>
        public VoidsList GetVoidsList(DateTime date, string recordType)
        {
            // A failed query that HandleException does not rethrow yields null here, and the
            // method then returns null instead of building a list.
            IDataReader reader = GetVoidsReadings_Reader(date, recordType);
            if (reader == null) return null;
            return new VoidsList(reader);
        }

          ///<summary>
        ///<para>Returns all unexported Void records based on date and recordType.</para>
        ///</summary>
        public static IDataReader GetVoidsReadings_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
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

                const string sql = @"Select
                      Voids.[Site]
                      ,Voids.[Date]
                      ,Voids.[Time]
                      ,Voids.[POSId]
                      ,Voids.[Shift]
                      ,Voids.[Operator] as operatorID
                      ,Voids.[SequenceNumber]
                      ,Voids.[Docket]
                      ,[ProductCode]
                      ,[CustomerCode]
                      ,[Price]
                      ,[Quantity]
                      ,[ProductGroup]
                      ,[ProductDept]
                      ,[CustCategory]
                      ,[Cost]
                      ,[Value]
                      ,[Reference]
                      ,[Swiped]
                      From Voids
                      left join tbMxDEMTransaction mx
                      on Voids.Date = mx.Date
                      and Voids.Time = mx.Time
                      and Voids.POSId = mx.POSId
                      and Voids.Shift = mx.Shift
                      and Voids.Operator = mx.OperatorID
                      and Voids.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType
                      and Voids.Date=@Date
                      where
                      mx.ID IS NULL
                      and Voids.Date=@Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                // Both parameters are bound by name, so @Date serves all of its uses in the SQL,
                // and @RecordType is declared with size 20.
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));

                CommandBehavior cb;
                // Without a transaction, closing the reader also closes the connection opened
                // above. With a transaction, the reader leaves the caller's connection open.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // Only the self-opened connection is closed on failure, before HandleException
                // decides whether to rethrow.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        public static IDataReader GetVoidsReadings_Reader(System.DateTime date, System.String recordType)
        {
            // Passing null selects the path that opens a dedicated connection, which lives until
            // the returned reader is closed.
            return GetVoidsReadings_Reader(date, recordType, null);
        }

	}
}
