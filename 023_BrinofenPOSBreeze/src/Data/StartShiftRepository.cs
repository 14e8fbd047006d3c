/*
 * Selects the StartShift rows for a given date that are not yet paired with a tbMxDEMTransaction
 * row of the given record type, and can wrap them in a StartShiftList. The list method reaches the
 * query through the overload without a transaction, which passes null and so makes the core method
 * open its own connection. With a transaction, the core method uses that transaction's connection
 * and leaves it open afterwards. The returned reader must be closed by its consumer to release a
 * self-opened connection.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class StartShiftRepository : IStartShiftRepository
    {
        /// <summary>
		/// <para>Retrieve all StartShift records from the StartShift 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.StartShiftList"></see> Breeze.StartShiftList</term>	 <description>Returns StartShiftList object containing item from StartShift table</description></item></list>        /// </summary>
        public StartShiftList GetStartShiftList(System.DateTime date, string recordType)
        {
            // Null here signals a query failure that was not rethrown, and it becomes a null list
            // rather than an empty one.
            IDataReader reader = GetStartShift_Reader(date, recordType);
            if (reader == null) return null;
            return new StartShiftList(reader);

        }

          ///<summary>
        ///<para>Returns StartShift records based on where clause.</para>
        ///</summary>
        public static IDataReader GetStartShift_Reader(System.DateTime date, System.String recordType, IDbTransaction transaction)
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

                // The marker test is an anti-join: rows with a tbMxDEMTransaction match are joined
                // and then removed by mx.ID IS NULL. Example: StartShift row 3 at POSId 2
                // disappears once a marker with ID 3, POSId 2, the same Date, Time, Shift and
                // OperatorID, and Type equal to recordType exists. Markers of other types leave it
                // in place.
                const string sql = @"Select
                      StartShift.[Site]
                      ,StartShift.[Date]
                      ,StartShift.[Time]
                      ,StartShift.[POSId]
                      ,StartShift.[Shift]
                      ,StartShift.[Operator] as operatorID
                      ,StartShift.[SequenceNumber]
                      From StartShift
                      left join tbMxDEMTransaction mx
                      on StartShift.Date = mx.Date
                      and StartShift.Time = mx.Time
                      and StartShift.POSId = mx.POSId
                      and StartShift.Shift = mx.Shift
                      and StartShift.Operator = mx.OperatorID
                      and StartShift.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType 
                      and StartShift.Date=@Date
                      where
                      mx.ID IS NULL
                      and StartShift.Date=@Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));

                CommandBehavior cb;
                // The reader closes the connection only when this method created the connection; a
                // transaction's connection is not closed with the reader.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // The transaction check prevents closing the caller's connection. A self-opened
                // connection is closed before the exception is passed to HandleException.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        public static IDataReader GetStartShift_Reader(System.DateTime date, System.String recordType)
        {
            // The null transaction sends the call down the path that opens and owns a new
            // connection.
            return GetStartShift_Reader(date, recordType,null);
        }

	}
}
