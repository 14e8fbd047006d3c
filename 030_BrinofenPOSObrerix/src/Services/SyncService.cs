/*
 * Static facade that forwards sync-table work to SyncRepository. Before each call it adds only
 * small conversions: choosing the transaction id, parsing the poll date, or turning a day count
 * into a cutoff date.
 */
using System;
using System.Data;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.POS.Obrerix.Data;

namespace Brinofen.POS.Obrerix.Services
{
    public class SyncService
    {
        public static int CreateMxTransactionTable()
        {
            return SyncRepository.CreateMxTransactionTable();
        }

        public static int InsertMxTransaction(Sales header)
        {
            long id = 0;
            // Records of subtype Sales are keyed by TransactionID, and every other subtype by
            // POSTransactionID. The generated id returned through out is discarded. PollDate goes
            // through DateTime.Parse, so an unparseable string throws before anything is written.
            long transactionId = header.RecordSubType == "Sales" ? header.TransactionID : header.POSTransactionID;
            return SyncRepository.InsertMxTransaction(out id, header.RecordSubType, transactionId,
                     header.BusinessDay, DateTime.Parse(header.PollDate), DateTime.Now, (IDbTransaction)null);
        }

        public static int DeleteMxTransactionObsoleteData(int dayBeforeObsolete, int maximumDeleteRowCount)
        {
            DateTime date = DateTime.Now.Date;
            // Math.Abs makes the sign irrelevant: 7 and -7 both give a cutoff of midnight seven
            // days before today, local time.
            return DeleteMxTransactionObsoleteData(date.AddDays(-1 * Math.Abs(dayBeforeObsolete)), maximumDeleteRowCount);
        }

        public static int DeleteMxTransactionObsoleteData(DateTime minimumDateToKeep, int maximumDeleteRowCount)
        {
            return SyncRepository.DeleteMxTransactionObsoleteData(minimumDateToKeep, maximumDeleteRowCount);
        }

        public static SyncTransactionList GetSyncTransactionByTypeAndId(string transactionType, long transactionId)
        {
            return SyncRepository.GetSyncTransactionByTypeAndId(transactionType, transactionId);
        }

        public static DayCloseList GetDayCloseRecords(DateTime start, DateTime end)
        {
            return SyncRepository.GetDayCloseRecords(ObrerixConfiguration.ObrerixDayCloseStartProcessingSequence, start, end);
        }

        public static DateTime GetCurrentBusinessDayInSystem()
        {
            return SyncRepository.GetCurrentBusinessDayInSystem_Scalar();
        }
    }
}
