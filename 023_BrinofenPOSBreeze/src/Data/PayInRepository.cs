/*
 * Fetches the PayIn entries for a single date that lack a tbMxDEMTransaction marker of the given
 * record type, and can wrap them in a PayInList. The list method uses the overload without a
 * transaction, so that path always opens a fresh connection from
 * BreezeConfiguration.BreezeConnectionString. The three-argument overload can instead run inside a
 * caller's transaction on that transaction's connection. The reader it returns is the only handle
 * on a self-opened connection, so closing the reader is what frees the connection.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class PayInRepository : IPayInRepository
    {
        /// <summary>
		/// <para>Retrieve all PayIn records from the PayIn 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.PayInList"></see> Breeze.PayInList</term>	 <description>Returns PayInList object containing item from PayIn table</description></item></list>        /// </summary>
        public PayInList GetPayInList(DateTime date, String recordType)
        {
            // A null reader, caused by an exception that HandleException did not rethrow, produces
            // a null list.
            IDataReader reader = GetPayInList_Reader(date, recordType);
            if (reader == null) return null;
            return new PayInList(reader);

        }

          ///<summary>
        ///<para>Returns PayIn records based on where clause that are not exported.</para>
        ///</summary>
        public static IDataReader GetPayInList_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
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

                // Operator is returned under the alias operatorID, so code reading this result
                // must look it up by that name. Example of the marker filter: a PayIn row at Time
                // 10:05 with SequenceNumber 7 is returned unless tbMxDEMTransaction has ID 7 with
                // the same Date, Time, POSId, Shift and OperatorID and a Type equal to recordType.
                const string sql = @"Select
                      PayIn.[Site]
                      ,PayIn.[Date]
                      ,PayIn.[Time]
                      ,PayIn.[POSId]
                      ,PayIn.[Shift]
                      ,PayIn.[Operator] as operatorID
                      ,PayIn.[SequenceNumber]
                      ,[Code]
                      ,[Amount]
                      ,[Description]
                      ,[Docket]
                      ,[RealOperator]
                      ,[ABN]
                      From [PayIn]
                      left join tbMxDEMTransaction mx
                      on PayIn.Date = mx.Date
                      and PayIn.Time = mx.Time
                      and PayIn.POSId = mx.POSId
                      and PayIn.Shift = mx.Shift
                      and PayIn.Operator = mx.OperatorID
                      and PayIn.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType 
                      and PayIn.Date=@Date
                      where
                      mx.ID IS NULL
                      and PayIn.Date = @Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));

                CommandBehavior cb;
                // The connection owner decides the behavior: this method when no transaction is
                // given, so CloseConnection; otherwise the caller, so Default.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // The connection is closed before HandleException so a failure does not keep a
                // self-opened connection open, whether or not the exception is rethrown.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        /// <summary>
        /// This overload supplies a null transaction, so the call always opens its own connection.
        /// </summary>
        public static IDataReader GetPayInList_Reader(System.DateTime date, System.String recordType)
        {
            return GetPayInList_Reader(date, recordType, null);
        }

	}
}
