/*
 * Reads sales data for invoicing from the Breeze database and turns it into InvoiceList objects.
 * Each interface method calls a static reader method. That method opens its own connection or
 * borrows the one from a supplied transaction, builds a parameterised query over
 * VW_SalesTransactions and returns the open reader wrapped in MxDataReader. A null reader, which
 * comes back only when a failure is swallowed, becomes a null list. One query finds whole invoices
 * on a date that have no tbMxDEMTransaction row of a given type; the other returns the item lines
 * of one invoice identified by its key columns.
 */
using System;
using System.Data;
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    /// <summary>
    /// Holds no state; every call opens or borrows its own connection, so one instance can serve
    /// any number of calls.
    /// </summary>
    public class InvoicesRepository : IInvoicesRepository
    {
        #region IInvoicesRepository methods

        /// <summary>
        /// A query with no matching rows still returns a reader, so a null result here means the
        /// reader call failed and the error was swallowed, not that there are no invoices.
        /// </summary>
        public InvoiceList GetUniqueInvoicesList(DateTime queryDate, string type)
        {
            IDataReader reader = GetUniqueInvoicesList_Reader(queryDate, type);

            if (reader == null)
            {
                return null;
            }
            else
            {
                return new InvoiceList(reader);
            }
        }

        /// <summary>
        /// The seven arguments are the key columns that a row from GetUniqueInvoicesList carries
        /// (Site, Date, Time, POSId, Shift, OperatorID, Docket), so passing one row's values back
        /// returns that invoice's item lines. Null has the same failure meaning as in
        /// GetUniqueInvoicesList.
        /// </summary>
        public InvoiceList GetItemSalesForInvoiceList(short site, DateTime date, DateTime time, int posID,
                                                      short shift, short operatorID, int docket)
        {
            IDataReader reader = GetItemSalesForInvoice_Reader(site, date, time, posID, shift, operatorID, docket);

            if (reader == null)
            {
                return null;
            }
            else
            {
                return new InvoiceList(reader);
            }
        }

        #endregion

        #region static methods

        /// <summary>
        /// Builds one summary row per invoice for the given day, leaving out any invoice that
        /// already has a tbMxDEMTransaction row whose Type equals type. With a transaction the
        /// query runs on that transaction's connection, which stays open after the reader closes.
        /// Without one, the connection opened here is tied to the reader by
        /// CommandBehavior.CloseConnection, so the caller must close or dispose the returned reader
        /// to release it.
        /// </summary>
        public static IDataReader GetUniqueInvoicesList_Reader(DateTime date, string type,
                                                        IDbTransaction transaction)
        {
            IDbConnection connection = null;
            try
            {
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // The left join plus "mx.ID IS NULL" keeps only sales lines with no
                // tbMxDEMTransaction row of this Type, matched on date, time, POS, operator and
                // docket; grouping then folds each invoice's lines into one row. Example: lines
                // with value 10 and 5, quantity 2 and 1, and UnitTaxPayClaim 0.5 and 1 give Value
                // 15, Quantity 3 and UnitTaxPayClaim 0.5*2 + 1*1 = 2. CustomerCode is part of the
                // grouping, so lines of one docket with different customer codes come back as
                // separate rows.
                IDbCommand command = DataHelper.CreateCommand(
                    "select" +
                    "      VW_SalesTransactions.Site," +
                    "      VW_SalesTransactions.Date," +
                    "      VW_SalesTransactions.Time," +
                    "      VW_SalesTransactions.POSId," +
                    "      VW_SalesTransactions.Shift," +
                    "      VW_SalesTransactions.Operator AS OperatorID," +
                    "      VW_SalesTransactions.Docket," +
                    "      VW_SalesTransactions.CustomerCode," +
                    "      sum(VW_SalesTransactions.value) as Value," +
                    "      sum(VW_SalesTransactions.quantity) as Quantity" +
                    "      ,sum(VW_SalesTransactions.UnitTaxPayClaim * convert(money,VW_SalesTransactions.quantity)) as UnitTaxPayClaim" +
                    "      From VW_SalesTransactions" +
                    "      left join tbMxDEMTransaction mx" +
                    "      on VW_SalesTransactions.Date = mx.Date" +
                    "      and VW_SalesTransactions.Time = mx.Time" +
                    "      and VW_SalesTransactions.POSId = mx.POSId" +
                    "      and VW_SalesTransactions.Operator = mx.OperatorID" +
                    "      and VW_SalesTransactions.Docket = mx.[ID]" +
                    "      and mx.Type = @Type" +
                    "      and VW_SalesTransactions.Date=@Date" +
                    "      where" +
                    "      VW_SalesTransactions.Date=@Date" +
                    "      and mx.ID IS NULL" +
                    "      group by VW_SalesTransactions.Site,VW_SalesTransactions.Date,VW_SalesTransactions.Time,VW_SalesTransactions.POSId,VW_SalesTransactions.Shift,VW_SalesTransactions.Operator,VW_SalesTransactions.Docket,VW_SalesTransactions.CustomerCode" +
                    "      order by VW_SalesTransactions.Site,VW_SalesTransactions.Date,VW_SalesTransactions.Time,VW_SalesTransactions.POSId,VW_SalesTransactions.Shift,VW_SalesTransactions.Operator,VW_SalesTransactions.Docket,VW_SalesTransactions.CustomerCode",
                    connection,
                    CommandType.Text, transaction);

                // Date is compared with "=", so only rows whose Date value is identical to date,
                // time part included, are returned.
                command.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                // Declared as NVarChar of size 10 for the comparison against mx.Type.
                command.Parameters.Add(DataHelper.CreateParameter("@Type", SqlDbType.NVarChar, 10, DataHelper.ParameterDbValue(type)));

                // Only a connection opened here is handed to the reader to close; a transaction's
                // connection must stay open for the rest of that transaction.
                CommandBehavior commandBehavior = (transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                // The reader was never created, so nothing else will close the connection opened
                // above; a borrowed connection is left to the transaction's owner.
                if (transaction == null && connection != null)
                {
                    connection.Close();
                }
                // HandleException decides whether the error propagates; when it returns false the
                // method falls through to return null, which the interface methods pass on as a
                // null list.
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Runs outside any transaction, so the returned reader owns its connection and closes it
        /// when it is closed.
        /// </summary>
        public static IDataReader GetUniqueInvoicesList_Reader(DateTime date, string type)
        {
            return GetUniqueInvoicesList_Reader(date, type, null);
        }

        /// <summary>
        /// Returns every line of one invoice, each with its own tax claim amount. Connection
        /// ownership and failure handling match GetUniqueInvoicesList_Reader.
        /// </summary>
        public static IDataReader GetItemSalesForInvoice_Reader(short site, DateTime date, DateTime time, int posId,
                                                         short shift, short operatorID, int docket,
                                                         IDbTransaction transaction)
        {
            IDbConnection connection = null;
            try
            {
                if (transaction == null)
                {
                    connection = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // UnitTaxPayClaim times quantity is rounded to two places per line, e.g. 0.333 × 3
                // = 0.999 becomes 1.00. The header query sums the unrounded products, so these
                // line values added up can differ from the header total by rounding.
                IDbCommand command = DataHelper.CreateCommand("Select " +
                                                    "      Site," +
                                                    "      Date," +
                                                    "      Time," +
                                                    "      POSId," +
                                                    "      Shift," +
                                                    "      Operator as OperatorID," +
                                                    "      SequenceNumber," +
                                                    "      Docket," +
                                                    "      TaxRate," +
                                                    "      ROUND(UnitTaxPayClaim*convert(money,VW_SalesTransactions.quantity),2) as UnitTaxPayClaim," +
                                                    "      ProductCode," +
                                                    "      CustomerCode," +
                                                    "      Pump," +
                                                    "      Hose," +
                                                    "      Price," +
                                                    "      PriceOverride," +
                                                    "      Quantity," +
                                                    "      ProductGroup," +
                                                    "      ProductDept," +
                                                    "      CustCategory," +
                                                    "      Cost," +
                                                    "      Value," +
                                                    "      SubAcct," +
                                                    "      ProductDescription," +
                                                    "      Reference," +
                                                    "      RecordType," +
                                                    "      Supplier" +
                                                    "      From VW_SalesTransactions" +
                                                    "      where site=@Site" +
                                                    "      and Date=@Date" +
                                                    "      and Time = @Time" +
                                                    "      and PosId = @PosId" +
                                                    "      and Shift=@Shift" +
                                                    "      and operator = @operatorID" +
                                                    "      and docket = @Docket",
                                                    connection,
                                                    CommandType.Text, transaction);

                command.Parameters.Add(DataHelper.CreateParameter("@Site", SqlDbType.SmallInt, DataHelper.ParameterDbValue(site)));
                command.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                command.Parameters.Add(DataHelper.CreateParameter("@Time", SqlDbType.DateTime, DataHelper.ParameterDbValue(time)));
                command.Parameters.Add(DataHelper.CreateParameter("@PosId", SqlDbType.Int, DataHelper.ParameterDbValue(posId)));
                command.Parameters.Add(DataHelper.CreateParameter("@Shift", SqlDbType.SmallInt, DataHelper.ParameterDbValue(shift)));
                command.Parameters.Add(DataHelper.CreateParameter("@OperatorID", SqlDbType.SmallInt, DataHelper.ParameterDbValue(operatorID)));
                command.Parameters.Add(DataHelper.CreateParameter("@Docket", SqlDbType.Int, DataHelper.ParameterDbValue(docket)));

                CommandBehavior commandBehavior = (transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                if (transaction == null && connection != null)
                {
                    connection.Close();
                }
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Transaction-free overload used by GetItemSalesForInvoiceList; the reader owns and closes
        /// its connection.
        /// </summary>
        public static IDataReader GetItemSalesForInvoice_Reader(short site, DateTime date, DateTime time, int posId,
                                                         short shift, short operatorID, int docket)
        {
            return GetItemSalesForInvoice_Reader(site, date, time, posId, shift, operatorID, docket, null);
        }

        #endregion
    }
}
