/*
 * Reads the cash drops of one day that still lack a tbMxDEMTransaction row of a given record type,
 * in two groups. The first group holds drops whose Type is not 2. The second holds Type 2 drops
 * paired with the EndShift record of the same POS, trade date, shift and operator. Each list
 * method gets an IDataReader from its static reader method and wraps it in a CashDropList. The
 * reader methods run on their own connection or on a caller's transaction, and send any error to
 * DataHelper.HandleException, which either rethrows it or leaves a null result.
 */
using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;
using System;
using System.Data;

namespace Brinofen.POS.Breeze.Data
{
    public class CashDropsRepository : ICashDropsRepository
    {
        /// <summary>
        /// Returns null when the reader method swallowed an error; otherwise returns a CashDropList
        /// over the day's drops whose Type is not 2.
        /// </summary>
        public CashDropList GetCashDropsList(DateTime date, string recordType)
        {
            IDataReader idr = GetCashDropsList_Reader(date, recordType);
            if (idr == null) return null;
            return new CashDropList(idr);
        }

        /// <summary>
        /// Same shape as GetCashDropsList but for Type 2 drops, whose Date and Time come from the
        /// matching EndShift row.
        /// </summary>
        public CashDropList GetFinalCashDropsList(DateTime date, string recordType)
        {
            IDataReader idr = GetFinalCashDropsList_Reader(date, recordType);
            if (idr == null) return null;
            return new CashDropList(idr);
        }

        /// <summary>
        /// With a null transaction, a connection is opened here and closed along with the reader.
        /// With a transaction, its connection is used and left open.
        /// </summary>
        public static IDataReader GetCashDropsList_Reader(DateTime date, string recordType, IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // The left join plus mx.ID IS NULL keeps only drops with no tbMxDEMTransaction row
                // of @RecordType matching on date, time, POS, operator and SequenceNumber against
                // ID. Example: a drop with SequenceNumber 7 drops out once a row of that type with
                // ID 7 and the same date, time, POS and operator exists.
                IDbCommand cmd = DataHelper.CreateCommand(@"select
        CashDrop.[Site],
        CashDrop.[Date],
        CashDrop.[Time],
        CashDrop.[POSId],
        CashDrop.[Shift],
        CashDrop.[Operator] as OperatorID,
        CashDrop.[SequenceNumber],
        CashDrop.[DropNumber],
        CashDrop.[SequenceNumber],
        CashDrop.[Type],
        CashDrop.[$five] as FiveValue,
        CashDrop.[$ten] as TenValue,
        CashDrop.[$twenty] as TwentyValue,
        CashDrop.[$fifty] as FiftyValue,
        CashDrop.[$hundred] as OneHundredValue,
        CashDrop.[$Twohundred] as TwoHundredValue,
        CashDrop.[cheque] as CheckValue,
        CashDrop.[Coin] as CoinValue
      from [CashDrop]
      left join tbMxDEMTransaction mx
        on CashDrop.Date = mx.Date
        and CashDrop.Time = mx.Time
        and CashDrop.POSId = mx.POSId
        and CashDrop.Operator = mx.OperatorID
        and CashDrop.SequenceNumber = mx.ID
        and mx.Type = @RecordType
        and CashDrop.Date=@Date      
      where
        CashDrop.Date=@Date
      and CashDrop.Type<>2
      and mx.ID IS NULL
",
                    conn, CommandType.Text, transaction);

                // @RecordType is bound as NVarChar of length 20, the same width the EndDay and
                // PumpTest repositories use.
                cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

                CommandBehavior behaviour = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behaviour));
            }
            catch (Exception ex)
            {
                // Only a connection opened here is closed; a transaction's connection stays with
                // its owner.
                if (transaction == null && conn != null)
                    conn.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }

            return null;
        }

        public static IDataReader GetCashDropsList_Reader(DateTime date, string recordType)
        {
            return GetCashDropsList_Reader(date, recordType, null);
        }

        /// <summary>
        /// Shares the connection handling of GetCashDropsList_Reader; only the query differs.
        /// </summary>
        public static IDataReader GetFinalCashDropsList_Reader(DateTime date, string recordType, IDbTransaction transaction)
        {
            IDbConnection conn = null;
            try
            {
                if (transaction == null)
                {
                    conn = DataHelper.CreateDbConnection(BreezeConfiguration.BreezeConnectionString);
                    conn.Open();
                }
                else
                    conn = transaction.Connection;

                // The inner join leaves out any Type 2 drop with no EndShift row for its POS,
                // TradeDate, Shift and Operator. It returns a drop once for each EndShift row that
                // matches. The reported Date and Time are the EndShift's, and the drop's own
                // values are kept as HistoryDate and HistoryTime. A tbMxDEMTransaction row at
                // either date and time pair excludes the drop.
                IDbCommand cmd = DataHelper.CreateCommand(@"select
        CashDrop.[Site],
        EndShift.[Date],
        EndShift.[Time],
        CashDrop.[Date] as [HistoryDate],
        CashDrop.[Time] as [HistoryTime],       
        CashDrop.[POSId],
        CashDrop.[Shift],
        CashDrop.[Operator] as OperatorID,
        CashDrop.[SequenceNumber],
        CashDrop.[DropNumber],
        CashDrop.[Type],
        CashDrop.[$five] as FiveValue,
        CashDrop.[$ten] as TenValue,
        CashDrop.[$twenty] as TwentyValue,
        CashDrop.[$fifty] as FiftyValue,
        CashDrop.[$hundred] as OneHundredValue,
        CashDrop.[$Twohundred] as TwoHundredValue,
        CashDrop.[cheque] as CheckValue,
        CashDrop.[Coin] as CoinValue
      from [CashDrop]
      join [EndShift]
      on [EndShift].POSId=[CashDrop].POSId
      and [EndShift].TradeDate=[CashDrop].TradeDate
      and [EndShift].Shift=[CashDrop].Shift
      and [EndShift].Operator=[CashDrop].Operator
      left join tbMxDEMTransaction mx
      on ((CashDrop.Date = mx.Date and CashDrop.Time = mx.Time)
      or (EndShift.Date = mx.Date and EndShift.Time = mx.Time))
      and CashDrop.POSId = mx.POSId
      and CashDrop.Operator = mx.OperatorID
      and CashDrop.SequenceNumber = mx.ID
      and mx.Type = @RecordType
      and CashDrop.Date=@Date
      where
        CashDrop.Date=@Date
      and CashDrop.Type=2
      and mx.ID IS NULL
",
                    conn, CommandType.Text, transaction);

                cmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime, DataHelper.ParameterDbValue(date)));
                cmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20, DataHelper.ParameterDbValue(recordType)));

                CommandBehavior behaviour = transaction == null ? CommandBehavior.CloseConnection : CommandBehavior.Default;
                return new MxDataReader(cmd.ExecuteReader(behaviour));
            }
            catch (Exception ex)
            {
                if (transaction == null && conn != null)
                    conn.Close();
                if (DataHelper.HandleException(ex))
                    throw;
            }

            return null;
        }

        public static IDataReader GetFinalCashDropsList_Reader(DateTime date, string recordType)
        {
            return GetFinalCashDropsList_Reader(date, recordType, null);
        }
    }
}
