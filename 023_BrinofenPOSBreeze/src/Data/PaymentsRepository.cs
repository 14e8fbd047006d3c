/*
 * Returns the Payments rows for one date, each combined with the customer code of its AcctPayment
 * row, leaving out rows that already have a tbMxDEMTransaction marker of the given record type.
 * GetPaymentsList feeds the reader from the two-argument overload into a PaymentsList. The
 * three-argument overload either opens its own connection or runs on the connection of a caller's
 * transaction. The reader's CommandBehavior ties a self-opened connection to the reader, so the
 * consumer must close the reader. Its filtering differs from the sibling repositories in two ways:
 * the AcctPayment join and a shorter marker key.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.POS.Breeze.BusinessObjects;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class PaymentsRepository : IPaymentsRepository
    {
        /// <summary>
		/// <para>Retrieve all Payments records from the Payments 
		/// table base on data and record type.</para>	<para>Objects and properties referenced by the documentation:</para>	<list type="table"><listheader><term>Object/Property</term>	 <description>Description</description>  </listheader><item>	 <term><see cref="Brinofen.POS.Breeze.BusinessObjects.PaymentsList"></see> Breeze.PaymentsList</term>	 <description>Returns PaymentsList object containing item from Payments table</description></item></list>        /// </summary>
        public PaymentsList GetPaymentsList(DateTime date, String recordType)
        {
            // A null from the reader method, caused by a failure that HandleException swallowed,
            // is returned as a null list.
            IDataReader reader = GetPaymentsList_Reader(date, recordType);
            if (reader == null) return null;
            return new PaymentsList(reader);

        }

          ///<summary>
        ///<para>Returns Payments records based on date and RecordType that are not exported.
        ///Joins to the AcctPayment table to get customer code.</para>
        ///</summary>
        public static IDataReader GetPaymentsList_Reader(System.DateTime date, System.String recordType, System.Data.IDbTransaction transaction)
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

                // Because the AcctPayment join is an inner join, a Payments row is returned only
                // if an AcctPayment row matches on Site, Date, Time, PosID, Shift, Operator and
                // Docket. A Payments row with two such matches appears twice. Unlike the other
                // repositories, the marker join omits Shift and has no date condition, so a marker
                // matching Date, Time, POSId, OperatorID, ID and Type hides the row whatever its
                // Shift. The date limit applies only in the where clause.
                const string sql = @"Select
                      [Payments].[Site]
                      ,[Payments].[Date]
                      ,[Payments].[Time]
                      ,[Payments].[POSId]
                      ,[Payments].[Shift]
                      ,[Payments].[Operator] as operatorID
                      ,[Payments].[SequenceNumber]
                      ,[Payments].[Docket]
                      ,[Payments].[SaleValue]
                      ,[Payments].[Tendered]
                      ,[Payments].[Change]
                      ,[Payments].[Rounding]
                      ,[Payments].[CreditAcc]
                      ,[Payments].[TenderGrp1Amt1]
                      ,[Payments].[TenderGrp1Amt2]
                      ,[Payments].[TenderGrp1Amt3]
                      ,[Payments].[TenderGrp1Amt4]
                      ,[Payments].[TenderGrp1Amt5]
                      ,[Payments].[TenderGrp1Amt6]
                      ,[Payments].[TenderGrp1Amt7]
                      ,[Payments].[TenderGrp1Amt8]
                      ,[Payments].[TenderGrp1Amt9]
                      ,[Payments].[TenderGrp2Amt1]
                      ,[Payments].[TenderGrp2Amt2]
                      ,[Payments].[TenderGrp2Amt3]
                      ,[Payments].[TenderGrp2Amt4]
                      ,[Payments].[TenderGrp2Amt5]
                      ,[Payments].[TenderGrp2Amt6]
                      ,[Payments].[TenderGrp2Amt7]
                      ,[Payments].[TenderGrp2Amt8]
                      ,[Payments].[TenderGrp2Amt9]
                      ,[Payments].[PaymentType]
                      ,[Payments].[Account]
                      ,[Payments].[EFTPrefix]
                      ,[Payments].[EFTExtendedPrefix]
                      ,[Payments].[EFTType]
                      ,[Payments].[DistCardNumber]
                      ,[Payments].[Reference]
                      ,[AcctPayment].[CustomerCode]
                      From [Payments]
                      Join [AcctPayment]
                      on  [Payments].Site   = [AcctPayment].Site
                      and [Payments].[Date] = [AcctPayment].[Date]
                      and [Payments].[Time] = [AcctPayment].[Time]
                      and [Payments].[PosID] = [AcctPayment].[PosID]
                      and [Payments].Shift  = [AcctPayment].Shift
                      and [Payments].Operator =[AcctPayment].Operator
                      and [Payments].Docket = [AcctPayment].Docket
                      left join tbMxDEMTransaction mx
                      on Payments.Date = mx.Date
                      and Payments.Time = mx.Time
                      and Payments.POSId = mx.POSId
                      and Payments.Operator = mx.OperatorID
                      and Payments.SequenceNumber = mx.ID
                      and mx.Type = @RecordType
                      where
                      mx.ID IS NULL
                      and [Payments].Date = @Date";

                IDbCommand idbcmd = DataHelper.CreateCommand(sql, idbcon, CommandType.Text, transaction);
                // The date is compared with equality against [Payments].Date, so the time of day
                // in date must match the stored value.
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@Date", SqlDbType.DateTime,
                    DataHelper.ParameterDbValue(date)));
                // The record type is passed as NVarChar with size 20, and it only takes part in
                // the marker match.
                idbcmd.Parameters.Add(DataHelper.CreateParameter("@RecordType", SqlDbType.NVarChar, 20,
                    DataHelper.ParameterDbValue(recordType)));
                
                CommandBehavior cb;
                // CloseConnection is chosen only for the connection this method opened. With a
                // transaction, Default keeps the caller's connection open after the reader closes.
                if (transaction == null)
                    cb = CommandBehavior.CloseConnection;
                else
                    cb = CommandBehavior.Default;

                return new MxDataReader(idbcmd.ExecuteReader(cb));

            }
            catch (System.Exception ex)
            {
                // This cleanup covers failures between opening the connection and creating the
                // reader; after a successful return, the reader owns the connection.
                if (transaction == null && idbcon != null)
                    idbcon.Close();
                // Rethrows when HandleException returns true. Otherwise control reaches the null
                // return, and the caller sees null rather than an exception.
                if (DataHelper.HandleException(ex))
                    throw;
            }
            return null;
        }
        /// <summary>
        /// Without a transaction the main overload opens a dedicated connection, which stays open
        /// until the returned reader is closed.
        /// </summary>
        public static IDataReader GetPaymentsList_Reader(System.DateTime date, System.String recordType)
        {
            return GetPaymentsList_Reader(date, recordType, null);
        }

	}
}
