/*
 * Returns the NoSale rows for one date that have no tbMxDEMTransaction row of the requested record
 * type, either as a raw reader or as a NoSaleList. The list method goes through the two-argument
 * overload, which supplies a null transaction, so a new connection is opened from
 * BreezeConfiguration.BreezeConnectionString. Passing a transaction instead reuses its connection
 * and runs the command inside it. The caller must close the returned reader, because for a
 * self-opened connection that is what closes the connection.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class NoSaleRepository : INoSaleRepository
    {
        /// <summary>
		/// <para>Retrieve all NoSale records from the NoSale 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.NoSaleList"></see> Breeze.NoSaleList</term>	 <description>Returns NoSaleList object containing item from NoSale table</description></item></list>        /// </summary>
        public NoSaleList GetNoSaleList(DateTime queryDate, string recordType)
        {
            IDataReader reader = GetNoSaleList_Reader(queryDate, recordType);
            // A null here comes from a failure that DataHelper.HandleException did not rethrow,
            // not from an empty result. A date with no rows still yields a reader.
            if (reader == null) return null;
            return new NoSaleList(reader);

        }

          ///<summary>
        ///<para>Returns all unexported NoSale records based on date and record type.</para>
        ///</summary>
        public static IDataReader GetNoSaleList_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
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

                // Date = @Date is tested twice. Inside the join it only narrows which markers can
                // match, while in the where clause it limits the output to the one date. Because
                // the test is equality, the time part of the date argument counts too: a value
                // carrying 09:15 matches only Date values that hold that exact time.
                const string sql = @"Select
                      NoSale.[Site]
                      ,NoSale.[Date]
                      ,NoSale.[Time]
                      ,NoSale.[POSId]
                      ,NoSale.[Shift]
                      ,NoSale.[Operator] as operatorID
                      ,NoSale.[SequenceNumber]
                      ,NoSale.[Docket]
                      ,[Reference]
                      ,[OpID]

                      From [NoSale]
                      left join tbMxDEMTransaction mx
                      on NoSale.Date = mx.Date
                      and NoSale.Time = mx.Time
                      and NoSale.POSId = mx.POSId
                      and NoSale.Shift = mx.Shift
                      and NoSale.Operator = mx.OperatorID
                      and NoSale.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType 
                      and NoSale.Date=@Date
                      where
                      mx.ID IS NULL
                      and NoSale.Date = @Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));

                CommandBehavior cb;
                // CloseConnection is used only when this method opened the connection, so closing
                // the reader frees it. The Default branch leaves a transaction's connection open
                // for the caller.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // The connection is closed before HandleException runs, so a failed call does not
                // leave a self-opened connection open. When HandleException returns false the
                // exception is dropped and null is returned below.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        public static IDataReader GetNoSaleList_Reader(System.DateTime date, System.String recordType)
        {
            return GetNoSaleList_Reader(date, recordType, null);
        }

	}
}
