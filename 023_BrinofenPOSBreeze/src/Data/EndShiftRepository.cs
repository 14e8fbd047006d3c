/*
 * Reads the EndShift rows for one date that have no matching tbMxDEMTransaction row of the given
 * record type, and turns them into an EndShiftList. GetEndShiftList calls the two-argument reader
 * overload, which passes a null transaction, so the three-argument overload opens its own
 * connection. With a caller's transaction it runs on that transaction's connection instead. The
 * returned reader keeps the connection in use until it is closed, so whoever consumes the reader
 * decides when the connection is released.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class EndShiftRepository : IEndShiftRepository
    {
        /// <summary>
		/// <para>Retrieve all EndShift records from the EndShift 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.EndShiftList"></see> Breeze.EndShiftList</term>	 <description>Returns EndShiftList object containing item from EndShift table</description></item></list>        /// </summary>
        public EndShiftList GetEndShiftList(System.DateTime date, string recordType)
        {
            // A null reader means the query failed and DataHelper.HandleException chose not to
            // rethrow. That null is passed on as a null list, not as an empty one.
            IDataReader reader = GetEndShift_Reader(date, recordType);
            if (reader == null) return null;
            return new EndShiftList(reader);

        }

          ///<summary>
        ///<para>Returns EndShift records based on where clause.</para>
        ///</summary>
        public static IDataReader GetEndShift_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
        {
            IDbConnection idbcon = null;
            try
            {
                if (transaction == null)
                {
                    // Opened here only when no transaction is given, and this method then owns the
                    // connection until the reader closes it.
                    idbcon = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    idbcon.Open();
                }
                else
                {
                    idbcon = transaction.Connection;
                }

                // The left join puts mx.Type inside the ON clause, and mx.ID IS NULL then keeps
                // only rows without a marker of this record type. Example: a row with
                // SequenceNumber 42 is dropped if tbMxDEMTransaction holds ID 42 with the same
                // Date, Time, POSId, Shift and operator and a Type equal to recordType. The row is
                // still returned if the only such marker has another Type.
                const string sql = @"Select
                      EndShift.[Site]
                      ,EndShift.[Date]
                      ,EndShift.[Time]
                      ,EndShift.[POSId]
                      ,EndShift.[Shift]
                      ,EndShift.[Operator] as operatorID
                      ,EndShift.[SequenceNumber]
                      From EndShift
                      left join tbMxDEMTransaction mx
                      on EndShift.Date = mx.Date
                      and EndShift.Time = mx.Time
                      and EndShift.POSId = mx.POSId
                      and EndShift.Shift = mx.Shift
                      and EndShift.Operator = mx.OperatorID
                      and EndShift.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType 
                      and EndShift.Date=@Date
                      where
                      mx.ID IS NULL
                      and EndShift.Date=@Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));
                
                CommandBehavior cb;
                // CloseConnection ties the self-opened connection's life to the reader. With a
                // transaction the caller's connection must stay open, so Default is used.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));
            }
            catch (System.Exception ex)
            {
                // Only a connection opened by this method is closed here; a transaction's
                // connection belongs to the caller.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        public static IDataReader GetEndShift_Reader(System.DateTime date, System.String recordType)
        {
            return GetEndShift_Reader(date, recordType, null);
        }

	}
}
