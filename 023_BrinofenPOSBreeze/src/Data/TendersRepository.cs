/*
 * Reads rows from the Breeze tenders table and turns them into TenderList objects. Each interface
 * method calls a static reader method that opens its own connection or borrows one from a supplied
 * transaction. The reader method runs a parameterised query and returns the open reader wrapped in
 * MxDataReader, or null when a failure is swallowed. One query returns the tender rows of a single
 * docket; the other returns tender rows on a date that have no matching sales line and no
 * tbMxDEMTransaction row of a given type.
 */
using System;
using System.Data;
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    /// <summary>
    /// Holds no state; every call opens or borrows its own connection.
    /// </summary>
    public class TendersRepository : ITendersRepository
    {
        #region ITendersRepository methods

        /// <summary>
        /// A docket with no tenders still yields a reader, so null here means the reader call
        /// failed and its error was swallowed.
        /// </summary>
        public TenderList GetTendersList(short site, DateTime date, DateTime time,
                                         int posID, short shift, short operatorID,
                                         int docket)
        {
            IDataReader reader = GetTendersList_Reader(site,
                                         date,
                                         time,
                                         posID,
                                         shift,
                                         operatorID,
                                         docket);
            if (reader == null)
            {
                return null;
            }

            else
            {
                return new TenderList(reader);
            }
        }

        /// <summary>
        /// Fixes the type to the text of MxDEMType.TenderOnly, so only tbMxDEMTransaction rows
        /// recorded under that name exclude a tender.
        /// </summary>
        public TenderList GetTenderOnlyList(DateTime queryDate)
        {
            IDataReader reader = GetTenderOnlyList_Reader(queryDate, MxDEMType.TenderOnly.ToString());

            if (reader == null)
            {
                return null;
            }

            else
            {
                return new TenderList(reader);
            }
        }

        #endregion

        #region static methods

        /// <summary>
        /// Matches tender rows on date, time, POS, shift, operator and docket, the key columns the
        /// invoice header query also returns. A caller can pass an invoice row's keys here to get
        /// that docket's tenders.
        /// </summary>
        public static IDataReader GetTendersList_Reader(short site, DateTime date, DateTime time,
                                         int posID, short shift, short operatorID,
                                         int docket,
                                         IDbTransaction transaction)
        {
            IDbConnection connection = null;
            try
            {
                if (transaction == null)
                {
                    // The connection opened here is closed in this method only when the read
                    // fails. Otherwise CloseConnection behaviour hands ownership to the reader.
                    connection = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    connection.Open();
                }
                else
                {
                    connection = transaction.Connection;
                }

                // Several tender rows can match one docket. SequenceNumber comes back with each
                // row, but there is no order by, so rows arrive in whatever order the server
                // returns.
                IDbCommand command = DataHelper.CreateCommand("select " +
                                                    "tenders.Site" +
                                                    "      , tenders.[Date]" +
                                                    "      , tenders.[Time]" +
                                                    "      , tenders.[POSId]" +
                                                    "      , tenders.Shift" +
                                                    "      , tenders.[Operator] as OperatorID" +
                                                    "      , tenders.[SequenceNumber]" +
                                                    "      , tenders.[Docket]" +
                                                    "      , SaleValue" +
                                                    "      , Tendered" +
                                                    "      , Change" +
                                                    "      , Rounding" +
                                                    "      , PaymentType" +
                                                    "      , TenderGrp1Amt1" +
                                                    "      , TenderGrp1Amt2" +
                                                    "      , TenderGrp1Amt3" +
                                                    "      , TenderGrp1Amt4" +
                                                    "      , TenderGrp1Amt5" +
                                                    "      , TenderGrp1Amt6" +
                                                    "      , TenderGrp2Amt1" +
                                                    "      , TenderGrp2Amt2" +
                                                    "      , TenderGrp2Amt3" +
                                                    "      , TenderGrp2Amt4" +
                                                    "      , TenderGrp2Amt5" +
                                                    "      , TenderGrp2Amt6" +
                                                    "      , TenderGrp2Amt7" +
                                                    "      , TenderGrp2Amt8" +
                                                    "      , TenderGrp2Amt9" +
                                                    "      from tenders " +
                                                    "      where " +
                                                    "        tenders.[Date] = @Date " +
                                                    "      and tenders.[Time] = @Time " +
                                                    "      and tenders.[POSId] = @PosID " +
                                                    "      and tenders.[Shift] = @Shift " +
                                                    "      and tenders.[Operator] = @OperatorID " +
                                                    "      and tenders.[Docket] = @Docket",
                                                    connection,
                                                    CommandType.Text, transaction);

                command.Parameters.Add(DataHelper.CreateParameter("@Site", SqlDbType.SmallInt, DataHelper.ParameterDbValue(site)));
                command.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                command.Parameters.Add(DataHelper.CreateParameter("@Time", SqlDbType.DateTime, DataHelper.ParameterDbValue(time)));
                command.Parameters.Add(DataHelper.CreateParameter("@PosID", SqlDbType.Int, DataHelper.ParameterDbValue(posID)));
                command.Parameters.Add(DataHelper.CreateParameter("@Shift", SqlDbType.SmallInt, DataHelper.ParameterDbValue(shift)));
                command.Parameters.Add(DataHelper.CreateParameter("@OperatorID", SqlDbType.SmallInt, DataHelper.ParameterDbValue(operatorID)));
                command.Parameters.Add(DataHelper.CreateParameter("@Docket", SqlDbType.Int, DataHelper.ParameterDbValue(docket)));

                // With CloseConnection the reader closes the connection opened above; Default
                // leaves a transaction's connection open for later commands.
                CommandBehavior commandBehavior = (transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                // The reader was never created, so nothing else will close the connection this
                // method opened.
                if (transaction == null && connection != null)
                {
                    connection.Close();
                }
                // When HandleException returns false the method returns null, which GetTendersList
                // passes on as a null list.
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Transaction-free overload used by GetTendersList; the returned reader owns its
        /// connection.
        /// </summary>
        public static IDataReader GetTendersList_Reader(short site, DateTime date, DateTime time,
                                        int posID, short shift, short operatorID,
                                        int docket)
        {
            return GetTendersList_Reader(site,
                                        date,
                                        time,
                                        posID,
                                        shift,
                                        operatorID,
                                        docket,
                                        null);
        }

        /// <summary>
        /// Returns tenders on queryDate that no sales line covers and that have not been recorded
        /// as recordType, using two left joins filtered on NULL. Connection ownership and failure
        /// handling match GetTendersList_Reader.
        /// </summary>
        public static IDataReader GetTenderOnlyList_Reader(DateTime queryDate, string recordType, IDbTransaction transaction)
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

                // The first left join looks for sales lines with the same date, time, POS, shift,
                // operator and docket, and "sv.Docket IS NULL" keeps only tenders with none. The
                // second looks for a tbMxDEMTransaction row of the given type, and "mx.ID IS NULL"
                // keeps tenders not yet recorded. An unmatched row survives a left join exactly
                // once, so no grouping is needed. Example: a tender whose docket has two sales
                // lines is dropped, not repeated; a tender with no sales line and no mx row of
                // this type is returned once.
                IDbCommand command = DataHelper.CreateCommand("select " +
                                                    "tenders.Site" +
                                                    "      , tenders.[Date]" +
                                                    "      , tenders.[Time]" +
                                                    "      , tenders.[POSId]" +
                                                    "      , tenders.Shift" +
                                                    "      , tenders.[Operator] as OperatorID" +
                                                    "      , tenders.[SequenceNumber]" +
                                                    "      , tenders.[Docket]" +
                                                    "      , tenders.SaleValue" +
                                                    "      , tenders.Tendered" +
                                                    "      , tenders.Change" +
                                                    "      , tenders.Rounding" +
                                                    "      , tenders.PaymentType" +
                                                    "      , TenderGrp1Amt1" +
                                                    "      , TenderGrp1Amt2" +
                                                    "      , TenderGrp1Amt3" +
                                                    "      , TenderGrp1Amt4" +
                                                    "      , TenderGrp1Amt5" +
                                                    "      , TenderGrp1Amt6" +
                                                    "      , TenderGrp2Amt1" +
                                                    "      , TenderGrp2Amt2" +
                                                    "      , TenderGrp2Amt3" +
                                                    "      , TenderGrp2Amt4" +
                                                    "      , TenderGrp2Amt5" +
                                                    "      , TenderGrp2Amt6" +
                                                    "      , TenderGrp2Amt7" +
                                                    "      , TenderGrp2Amt8" +
                                                    "      , TenderGrp2Amt9" +
                                                    "      from tenders" +
                                                    "      left join VW_SalesTransactions sv" +
                                                    "      on tenders.Date = sv.Date" +
                                                    "      and tenders.Time = sv.Time" +
                                                    "      and tenders.POSId = sv.POSId" +
                                                    "      and tenders.Shift = sv.Shift" +
                                                    "      and tenders.Operator = sv.Operator" +
                                                    "      and tenders.Docket = sv.Docket" +
                                                    "      left join tbMxDEMTransaction mx" +
                                                    "      on tenders.Date = mx.Date" +
                                                    "      and tenders.Time = mx.Time" +
                                                    "      and tenders.POSId = mx.POSId" +
                                                    "      and tenders.Shift = mx.Shift" +
                                                    "      and tenders.Operator = mx.OperatorID" +
                                                    "      and tenders.Docket = mx.[ID]" +
                                                    "      and mx.Type = @RecordType" +
                                                    "      where" +
                                                    "        mx.ID IS NULL" +
                                                    "      and sv.Docket IS NULL" +
                                                    "      and tenders.[Date] = @QueryDate",
                                                    connection,
                                                    CommandType.Text, transaction);

                // tenders.[Date] is compared with "=", so only rows whose Date value is identical
                // to queryDate, time part included, are returned.
                command.Parameters.Add(DataHelper.CreateParameter("@QueryDate", SqlDbType.DateTime, DataHelper.ParameterDbValue(queryDate)));
                // Declared as NVarChar of size 20, while the invoice query declares its type
                // parameter with size 10.
                command.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

                // Same ownership rule as in GetTendersList_Reader.
                CommandBehavior commandBehavior = (transaction == null) ? CommandBehavior.CloseConnection : CommandBehavior.Default;

                return new MxDataReader(command.ExecuteReader(commandBehavior));
            }
            catch (Exception ex)
            {
                // Nothing else will close the connection opened here once the reader failed to be
                // created.
                if (transaction == null && connection != null)
                {
                    connection.Close();
                }
                // A false result from HandleException makes the method return null, which
                // GetTenderOnlyList passes on.
                if (DataHelper.HandleException(ex))
                {
                    throw;
                }
            }
            return null;
        }

        /// <summary>
        /// Transaction-free overload used by GetTenderOnlyList; the reader closes its own
        /// connection.
        /// </summary>
        public static IDataReader GetTenderOnlyList_Reader(DateTime queryDate, string recordType)
        {
            return GetTenderOnlyList_Reader(queryDate, recordType, null);
        }

        #endregion
    }
}
