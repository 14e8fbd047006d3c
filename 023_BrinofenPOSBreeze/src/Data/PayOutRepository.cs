/*
 * Reads the PayOut rows for one date that have no tbMxDEMTransaction marker of the given record
 * type, and exposes them as a reader or as a PayOutList. The list method passes through the
 * two-argument overload, which sends a null transaction, so the core overload opens its own
 * connection. When the caller supplies a transaction, the query joins that transaction on its
 * existing connection. Closing the returned reader releases a self-opened connection.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class PayOutRepository : IPayOutRepository
    {
        /// <summary>
		/// <para>Retrieve all PayOut records from the PayOut 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.PayOutList"></see> Breeze.PayOutList</term>	 <description>Returns PayOutList object containing item from PayOut table</description></item></list>        /// </summary>
        public PayOutList GetPayOutList(DateTime date, string recordType)
        {
            // This is null only when the query threw and DataHelper.HandleException returned
            // false. That null is returned unchanged instead of an empty PayOutList.
            IDataReader reader = GetPayOutList_Reader(date, recordType);
            if (reader == null) return null;
            return new PayOutList(reader);

        }

          ///<summary>
        ///<para>Returns PayOut records based on where clause that are not exported.</para>
        ///</summary>
        public static IDataReader GetPayOutList_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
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

                // The alias here is OperatorID with a capital O, unlike operatorID in the PayIn
                // query. A row survives only if no marker matches all six key columns with the
                // same Type. Example: a marker with ID 15 and a different Type does not hide
                // PayOut row 15.
                const string sql = @"Select
                      PayOut.[Site]
                      ,PayOut.[Date]
                      ,PayOut.[Time]
                      ,PayOut.[POSId]
                      ,PayOut.[Shift]
                      ,PayOut.[Operator] as OperatorID
                      ,PayOut.[SequenceNumber]
                      ,[Code]
                      ,[Amount]
                      ,[Description]
                      ,[Docket]
                      ,[RealOperator]
                      ,[ABN]
                      From [PayOut]
                      left join tbMxDEMTransaction mx
                      on PayOut.Date = mx.Date
                      and PayOut.Time = mx.Time
                      and PayOut.POSId = mx.POSId
                      and PayOut.Shift = mx.Shift
                      and PayOut.Operator = mx.OperatorID
                      and PayOut.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType 
                      and PayOut.Date=@Date
                      where
                      mx.ID IS NULL
                      and PayOut.Date = @Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                // @Date is typed as DateTime and compared with equality, so the time part of the
                // date argument has to match the stored Date values exactly.
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));

                CommandBehavior cb;
                // With CloseConnection, disposing the reader also closes the connection this
                // method opened. Default leaves a transaction's connection under the caller's
                // control.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // Only a connection created in this method is closed here; the transaction's
                // connection stays open.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        /// <summary>
        /// The null transaction makes the core overload create and own the connection, so the
        /// caller must close the returned reader.
        /// </summary>
        public static IDataReader GetPayOutList_Reader(System.DateTime date, System.String recordType)
        {
            return GetPayOutList_Reader(date, recordType, null);
        }

	}
}
