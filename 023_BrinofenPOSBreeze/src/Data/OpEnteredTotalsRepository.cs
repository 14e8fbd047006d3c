/*
 * Builds one row per operator-entered totals record for a date by combining OpEnteredTotals1 with
 * OpEnteredTotals3. Records already matched by a tbMxDEMTransaction row of the given record type
 * are skipped. GetOpEnteredTotalsList hands the reader from the two-argument overload to the
 * OpEnteredTotalsList constructor, while the three-argument overload does the work, either on its
 * own connection or inside the caller's transaction. Connection cleanup follows the reader: a
 * self-opened connection closes when the reader closes, and on an error it is closed at once.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class OpEnteredTotalsRepository : IOpEnteredTotalsRepository
    {
        /// <summary>
		/// <para>Retrieve all OpEnteredTotals records from the OpEnteredTotals 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.OpEnteredTotalsList"></see> Breeze.OpEnteredTotalsList</term>	 <description>Returns OpEnteredTotalsList object containing item from OpEnteredTotals table</description></item></list>        /// </summary>
        public OpEnteredTotalsList GetOpEnteredTotalsList(DateTime date, string recordType)
        {
            IDataReader reader = GetOpEnteredTotalsList_Reader(date, recordType);
            // A null reader reaches the caller as a null list, which is different from a list
            // built from zero rows.
            if (reader == null) return null;
            return new OpEnteredTotalsList(reader);

        }

          ///<summary>
        ///<para>Returns OpEnteredTotals records based on where clause.</para>
        ///</summary>
        public static IDataReader GetOpEnteredTotalsList_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
        {
            // Declared outside the try so the catch block can close a connection that was opened
            // before the failure.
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

                // The inner join pairs each OpEnteredTotals1 row with the OpEnteredTotals3 rows
                // that share Date, Time, POSId, Shift and Operator; SequenceNumber is not part of
                // that join. A row with no OpEnteredTotals3 partner is left out entirely, and a
                // row with two partners comes back twice. Cash through Floatout, including the
                // nine Crd total and quantity pairs, come from OpEnteredTotals1, and EFT1 to EFT11
                // with their quantities come from OpEnteredTotals3. The marker check uses only
                // OpEnteredTotals1 columns.
                const string sql = @"Select
                      OpEnteredTotals1.[Site]
                      ,OpEnteredTotals1.[Date]
                      ,OpEnteredTotals1.[Time]
                      ,OpEnteredTotals1.[POSId]
                      ,OpEnteredTotals1.[Shift]
                      ,OpEnteredTotals1.[Operator] as operatorID
                      ,OpEnteredTotals1.[SequenceNumber]
                      ,OpEnteredTotals1.[Cash]
                      ,OpEnteredTotals1.[Cheques]
                      ,OpEnteredTotals1.[QtyCheques]
                      ,OpEnteredTotals1.[Acct]
                      ,OpEnteredTotals1.[QtyAcct]
                      ,OpEnteredTotals1.[ManEFT]
                      ,OpEnteredTotals1.[QtyManEFT]
                      ,OpEnteredTotals1.[Crd1Total]
                      ,OpEnteredTotals1.[QtyCrd1]
                      ,OpEnteredTotals1.[Crd2Total]
                      ,OpEnteredTotals1.[QtyCrd2]
                      ,OpEnteredTotals1.[Crd3Total]
                      ,OpEnteredTotals1.[QtyCrd3]
                      ,OpEnteredTotals1.[Crd4Total]
                      ,OpEnteredTotals1.[QtyCrd4]
                      ,OpEnteredTotals1.[Crd5Total]
                      ,OpEnteredTotals1.[QtyCrd5]
                      ,OpEnteredTotals1.[Crd6Total]
                      ,OpEnteredTotals1.[QtyCrd6]
                      ,OpEnteredTotals1.[Crd7Total]
                      ,OpEnteredTotals1.[QtyCrd7]
                      ,OpEnteredTotals1.[Crd8Total]
                      ,OpEnteredTotals1.[QtyCrd8]
                      ,OpEnteredTotals1.[Crd9Total]
                      ,OpEnteredTotals1.[QtyCrd9]
                      ,OpEnteredTotals1.[TokenTotal]
                      ,OpEnteredTotals1.[QtyToken]
                      ,OpEnteredTotals1.[Floatin]
                      ,OpEnteredTotals1.[Floatout]
                      ,OpEnteredTotals3.[EFT1]
                      ,OpEnteredTotals3.[QtyEFT1]
                      ,OpEnteredTotals3.[EFT2]
                      ,OpEnteredTotals3.[QtyEFT2]
                      ,OpEnteredTotals3.[EFT3]
                      ,OpEnteredTotals3.[QtyEFT3]
                      ,OpEnteredTotals3.[EFT4]
                      ,OpEnteredTotals3.[QtyEFT4]
                      ,OpEnteredTotals3.[EFT5]
                      ,OpEnteredTotals3.[QtyEFT5]
                      ,OpEnteredTotals3.[EFT6]
                      ,OpEnteredTotals3.[QtyEFT6]
                      ,OpEnteredTotals3.[EFT7]
                      ,OpEnteredTotals3.[QtyEFT7]
                      ,OpEnteredTotals3.[EFT8]
                      ,OpEnteredTotals3.[QtyEFT8]
                      ,OpEnteredTotals3.[EFT9]
                      ,OpEnteredTotals3.[QtyEFT9]
                      ,OpEnteredTotals3.[EFT10]
                      ,OpEnteredTotals3.[QtyEFT10]
                      ,OpEnteredTotals3.[EFT11]
                      ,OpEnteredTotals3.[QtyEFT11]
                      From OpEnteredTotals1
                      join OpEnteredTotals3
                      on OpEnteredTotals1.Date = OpEnteredTotals3.Date
                      and OpEnteredTotals1.Time = OpEnteredTotals3.Time
                      and OpEnteredTotals1.POSId =OpEnteredTotals3.POSId
                      and OpEnteredTotals1.Shift =OpEnteredTotals3.Shift
                      and OpEnteredTotals1.Operator =OpEnteredTotals3.Operator
                      left join tbMxDEMTransaction mx
                      on OpEnteredTotals1.Date = mx.Date
                      and OpEnteredTotals1.Time = mx.Time
                      and OpEnteredTotals1.POSId = mx.POSId
                      and OpEnteredTotals1.Shift = mx.Shift
                      and OpEnteredTotals1.Operator = mx.OperatorID
                      and OpEnteredTotals1.SequenceNumber = mx.[ID]
                      and mx.Type = @RecordType 
                      and OpEnteredTotals1.Date=@Date
                      where
                      mx.ID IS NULL
                      and OpEnteredTotals1.Date = @Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);

                // @Date appears three times in the SQL and @RecordType once, and all of those uses
                // are served by these two named parameters. @RecordType is declared as NVarChar
                // with size 20.
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));

                CommandBehavior cb;
                // Without a transaction, the connection opened above has no other owner, so
                // CloseConnection makes closing the reader release it. A transaction's connection
                // must outlive this reader, so Default is used there.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // The transaction check keeps this method from closing a connection the caller is
                // still using for its transaction.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                // A true result rethrows the original exception. A false result falls through to
                // the null return, which GetOpEnteredTotalsList turns into a null list.
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        /// <summary>
        /// Passing null makes the main overload open and own a connection, so the caller has to
        /// close the returned reader to release it.
        /// </summary>
        public static IDataReader GetOpEnteredTotalsList_Reader(System.DateTime date, System.String recordType)
        {
            return GetOpEnteredTotalsList_Reader(date, recordType, null);
        }

	}
}
