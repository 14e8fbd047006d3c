using System.Data.SqlClient;

namespace Brinofen.POS.NewPOSSummary.BusinessObjects
{
	using System;
    using System.Collections.Generic;
    using BusinessObjects;
    using RENVATEC.Utilities;
    using ReportClasses;
    using Brinofen.BusinessObjects.LiveLink;
    using Services;
    using Services.Interface;
    

    internal class NewReports
    {
        #region methods

        internal static INewReport CreateReport(string reportType, string xmlFileName)
        {
            INewReport newPOSSummaryReport = null;
            // Enum.Parse throws on a name that is not an enum member. The default branch only
            // catches members with no case, and returns null for them.
            switch ((NewPOSReport)Enum.Parse(typeof(NewPOSReport), reportType))
            {
                case NewPOSReport.HOURLYSALES:
                    newPOSSummaryReport = new HourlySalesReport(xmlFileName);
                    break;

                case NewPOSReport.CASH:
                    newPOSSummaryReport = new CashReport(xmlFileName);
                    break;

                default:
                    MxLogger.LogError(MxLogger.LogCategory.NewPOSSummary, "Unhandled report type:[{0}] could not create NewPOSSummary report.", reportType);
                    break;
            }

            return newPOSSummaryReport;
        }

        /// <summary>
        /// Function to create unique transactionId
        /// </summary>
        /// <param name="dateTime">BussinessDay</param>
        /// <param name="segmentId">SegmentId</param>
        /// <param name="registerId">RegisterId</param>
        /// <returns>Transaction Id</returns>
        internal static Int64 CreateTransactionId(string dateTime, string segmentId, int registerId)
        {
            // This is plain string concatenation. For example, "20240105", "3" and 12 give
            // 20240105312. Different parts can therefore concatenate to the same id, and a long
            // result overflows Int64.Parse.
            return Int64.Parse(string.Format("{0}{1}{2}", dateTime, segmentId, registerId));
        }

        /// <summary>
        /// Function to create unique transactionId
        /// </summary>
        /// <param name="dateTime">BussinessDay</param>
        /// <param name="segmentId">SegmentId</param>
        /// <param name="registerId">RegisterId</param>
        /// <param name="salesTypeId">SalesTypeId</param>
        /// <returns>Transaction Id</returns>
        internal static Int64 CreateTransactionId(string dateTime, string segmentId, int registerId, Int32 salesTypeId)
        {
            return Int64.Parse(string.Format("{0}{1}{2}{3}", dateTime, segmentId, registerId, salesTypeId));
        }

        /// <summary>
        /// Get the type of Record
        /// </summary>
        /// <typeparam name="T">Enums in sales sc</typeparam>
        /// <param name="recordType">
        ///     All the enums in sales class
        /// </param>
        /// <returns>the value of the string</returns>
        internal static string GetRecordType<T>(T recordType)
        {
            return EnumUtils<T>.GetClassName(recordType);
        }

        internal static List<Sales> GetReverseTransaction(int entityId, DateTime businessDay, int registerid, Int64 transactionId, int transactionVersion)
        {
            List<Sales> deleteSalesList = (List<Sales>)Brinofen.Services.LiveLink.SalesMainService.GetTransactionRecords(entityId, businessDay, registerid, transactionId, transactionVersion, null);

            // ForEach changes the fetched objects themselves; no copies are made.
            deleteSalesList.ForEach(Reverse);

            return deleteSalesList;
        }

        /// <summary>
        /// Method to change the values in the object to make it negative so it results in a reversal
        /// </summary>
        /// <param name="i"></param>
        internal static void Reverse(Sales i)
        {
            // Amounts, counts and tax are negated so that the fetched records cancel the originals
            // once inserted. Each record's version is raised by one, and its sync state is cleared
            // so it gets sent again.
            int reverseValue = -1;

            i.PollAmount = i.PollAmount * (decimal)reverseValue;
            i.PollCount = i.PollCount * reverseValue;
            i.ItemTax = i.ItemTax * (decimal)reverseValue;
            i.ItemDiscount = i.ItemDiscount * (decimal)reverseValue;
            i.Synced = 0;
            i.SyncToken = null;
            i.TransactionVersion = i.TransactionVersion + 1;
        }

        #endregion methods
    }
}
