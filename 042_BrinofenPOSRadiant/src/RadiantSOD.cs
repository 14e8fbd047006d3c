/*
 * Generates start-of-day (SOD) and end-of-day (EOD) control records for business dates, working
 * from a transaction export, a LiteSum document or a checksum export, each behind its own
 * RadiantConfiguration flag. The public entry points work out a business date and a time, then
 * pass them to the private CreateSOD/CreateEOD. Those skip dates before a threshold from
 * SalesMainService and dates that already have a matching SalesSummary record. They then move the
 * time to fit around neighbouring transactions, build a header record and a summary record, and
 * write both in one SQL transaction through Submit. GetAdjustedTransactionTimeForBusinessDay is a
 * separate public helper that clamps a transaction time into its business day.
 */
using System;
using Brinofen.POS.Radiant.LiteSum;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;
using System.Data.SqlClient;
using Brinofen.Common.Data;
using Brinofen.POS.Radiant;

namespace Brinofen.POS.Radiant
{
    public class RadiantSOD
    {

        /// <summary>
        /// Uses the business date of the first transaction, then the earliest start time among
        /// transactions that share that date. Transactions with other dates are ignored. Example: a
        /// first transaction on day D at 09:05, then D at 08:50, then D+1 at 07:00 gives D and
        /// 08:50. An empty export leaves both values at DateTime.MinValue, which the private
        /// CreateSOD then rejects at its open-date check.
        /// </summary>
        public static void CreateSOD(TransactionExport TransExport)
        {

            if (!RadiantConfiguration.RadiantAutoGenerateSODFromTLD)
                return;

            DateTime businessDate=DateTime.MinValue;
            DateTime timeStamp= DateTime.MinValue;

            foreach (TransactionExportTransaction transaction in TransExport.Transaction)
            {
                // Both values still at MinValue means no transaction has been taken yet, so the
                // first one seeds them.
                if (( businessDate==DateTime.MinValue) && (timeStamp==DateTime.MinValue))
                {
                    businessDate = transaction.TranHeader.business_date;
                    timeStamp = transaction.TranHeader.start_time;
                }
                else
                {
                    if ((businessDate == transaction.TranHeader.business_date) && (timeStamp > transaction.TranHeader.start_time))
                    {
                        timeStamp = transaction.TranHeader.start_time;
                    }
                }
            }
       
            // Passing true lets GetAdjustedSODTime fall back to the business date itself when the
            // previous day has no transactions.
            CreateSOD(businessDate, timeStamp ,true);
        }

        /// <summary>
        /// The settlement date splits the work with CreateEOD(RadiantDocument). This method makes
        /// SODs for buckets after it and EODs only for closed buckets before it. CreateEOD handles
        /// closed buckets on or after it. With no settlement date, every bucket gets an SOD and
        /// every closed bucket gets an EOD here.
        /// </summary>
        public static void CreateSOD(RadiantDocument liteSumDocument)
        {
            if (!RadiantConfiguration.RadiantAutoGenerateSODEODFromLiteSum)
                return;

            DateTime? settlementDate = GetSettlementDate(liteSumDocument);

            if (liteSumDocument != null && liteSumDocument.BusinessDate != null)
            {
                // Walks the BusinessDate buckets from the last array element to the first; each
                // bucket is compared with the element just before it in the array.
                for (int i = liteSumDocument.BusinessDate.Length; i > 0; --i)
                {

                    RadiantDocumentBusinessDate tempBusinessDate = liteSumDocument.BusinessDate[i - 1];

                    if ((settlementDate == null || Convert.ToDateTime(tempBusinessDate.Date) > settlementDate))
                    {
                       
                        // Passing false keeps the bucket's Opened time when the previous day has
                        // no transactions, instead of replacing it with the bare business date.
                        CreateSOD(Convert.ToDateTime(tempBusinessDate.Date), Convert.ToDateTime(tempBusinessDate.Opened),false);
                        
                    }
                  
                    // Only buckets with status "C" carry a close time to build an EOD from.
                    if (tempBusinessDate.Status == "C")
                    {
                        if (settlementDate == null || Convert.ToDateTime(tempBusinessDate.Date) < settlementDate)
                        {
                            RadiantDocumentBusinessDate previousBusinessDate = (i > 1) ? liteSumDocument.BusinessDate[i - 2] : null;
                            // If this bucket closed after the earlier array element opened, the
                            // EOD is pulled back to one second before that open. Example: Closed
                            // 06:00 against an Opened of 05:30 gives an EOD at 05:29:59.
                            if (previousBusinessDate != null && Convert.ToDateTime(tempBusinessDate.Closed) > Convert.ToDateTime(previousBusinessDate.Opened))
                            {
                                CreateEOD(Convert.ToDateTime(tempBusinessDate.Date)
                                , Convert.ToDateTime(previousBusinessDate.Opened).AddSeconds(-1));

                            }else
                            CreateEOD(Convert.ToDateTime(tempBusinessDate.Date),Convert.ToDateTime(tempBusinessDate.Closed));
                        }
                    }
                }
            }


            /*
             * If no business date bucket is available then we need 
             * to determine open and close time 
             * from the operator stats by employee .
             */
            else if (liteSumDocument!=null && liteSumDocument.OperStatsByEmployeeShift != null)
            {
                // Fallback when there are no buckets: the business date comes from the first shift
                // entry, and the open time is the earliest ShiftOpenTime among entries with that
                // same date. An empty shift array leaves MinValue, which the private CreateSOD
                // rejects.
                DateTime businessDate = DateTime.MinValue;
                DateTime openTime = DateTime.MinValue;

                foreach (RadiantDocumentOperStatsByEmployeeShift operatorStat in liteSumDocument.OperStatsByEmployeeShift)
                {
                    if (businessDate == DateTime.MinValue && openTime == DateTime.MinValue)
                    {
                        businessDate = Convert.ToDateTime(operatorStat.BusinessDate);
                        openTime = Convert.ToDateTime(operatorStat.ShiftOpenTime);
                    }
                    else
                    {
                        if (businessDate == Convert.ToDateTime(operatorStat.BusinessDate) && openTime > Convert.ToDateTime(operatorStat.ShiftOpenTime))
                        {
                            openTime = Convert.ToDateTime(operatorStat.ShiftOpenTime);
                        }
                    }
                }

                CreateSOD(businessDate, openTime, true);

            }

        }

        /// <summary>
        /// Does nothing unless the first shift entry supplies a settlement date. It then creates
        /// SODs for buckets dated after that date and EODs for closed buckets dated on or after it.
        /// The end time is clamped against the earlier array element exactly as in
        /// CreateSOD(RadiantDocument).
        /// </summary>
        public static void CreateEOD(RadiantDocument liteSumDocument)
        {
            if (!RadiantConfiguration.RadiantAutoGenerateSODEODFromLiteSum)
                return;

            DateTime? settlementDate = GetSettlementDate(liteSumDocument);

            if (liteSumDocument != null && liteSumDocument.BusinessDate != null)
            {
                for (int i = liteSumDocument.BusinessDate.Length; i > 0; --i)
                {

                    RadiantDocumentBusinessDate tempBusinessDate = liteSumDocument.BusinessDate[i - 1];

                    if ((settlementDate != null && Convert.ToDateTime(tempBusinessDate.Date) > settlementDate))
                    {
                       
                        CreateSOD(Convert.ToDateTime(tempBusinessDate.Date), Convert.ToDateTime(tempBusinessDate.Opened),false);
                       
                    }

                    if (tempBusinessDate.Status == "C")
                    {
                        // Uses >= here, while CreateSOD(RadiantDocument) uses <, so a closed
                        // bucket on the settlement date gets its EOD only from this method.
                        if (settlementDate != null && Convert.ToDateTime(tempBusinessDate.Date) >= settlementDate)
                        {
                            RadiantDocumentBusinessDate previousBusinessDate = (i > 1) ? liteSumDocument.BusinessDate[i - 2] : null;
                            if (previousBusinessDate != null && Convert.ToDateTime(tempBusinessDate.Closed) > Convert.ToDateTime(previousBusinessDate.Opened))
                            {
                                CreateEOD(Convert.ToDateTime(tempBusinessDate.Date)
                                , Convert.ToDateTime(previousBusinessDate.Opened).AddSeconds(-1));

                            }
                            else
                                CreateEOD(Convert.ToDateTime(tempBusinessDate.Date), Convert.ToDateTime(tempBusinessDate.Closed));
                        }
                    }
                }
            }
        }

        /*
         * Gets the business date of the first operator statistics by
         * employee shift entry, if there is one.
         */
        private static DateTime? GetSettlementDate(RadiantDocument liteSumDocument)
        {
            DateTime? settlementDate = null;
            if (liteSumDocument != null && liteSumDocument.OperStatsByEmployeeShift != null && liteSumDocument.OperStatsByEmployeeShift.Length > 0)
            {
                settlementDate = Convert.ToDateTime(liteSumDocument.OperStatsByEmployeeShift[0].BusinessDate);
            }

            return settlementDate;
        }


        /// <summary>
        /// Uses the checksum's closed_time unchanged as the end time; GetAdjustedEODTime may still
        /// move it.
        /// </summary>
        public static void CreateEOD(ExportChecksum checksumExport)
        {

            if (RadiantConfiguration.RadiantGenerateEODFromTLDCheckSum)

                CreateEOD(Convert.ToDateTime(checksumExport.business_date), checksumExport.closed_time);
        }


        /// <summary>
        /// Shared SOD writer. It returns early for dates on or before the latest day-open date and
        /// for dates that already have a SalesSummary/Start record. Otherwise it writes a
        /// zero-amount header plus summary pair stamped with the adjusted start time.
        /// </summary>
        private static void CreateSOD(DateTime businessDate, DateTime startTime, bool adjustTimeStamp)
        {
            if (businessDate <= SalesMainService.GetLatestDayOpenDate())
            {
                return; // for prior date, we cannot generate SOD because there is no link between SOD and previous EOD
            }

            // Because this check looks for the summary record built below, a second call for the
            // same date writes nothing.
            if (IsSODCreated(businessDate))
            {
                return;
            }

          

            System.Int32 entityId = StoreInfoService.GetEntityId();
            DateTime posTimeStamp = System.DateTime.Now;
            // The ID depends only on the DayStart code and the date, so it is the same on every
            // run for that date. It is also reused as the workstation ID.
            System.Int64 transactionId = RadiantServices.GetTransactionIDForBusinessDate(Brinofen.POS.Radiant.RadiantServices.LiteSumTranType.DayStart, businessDate);
            System.Int64 workstationId = transactionId;
            System.Int32 shiftNumber = 0;
            System.Int32 operatorId = 0;
            System.String operatorName = "";
            
            DateTime adjustedTime = GetAdjustedSODTime(businessDate, startTime,adjustTimeStamp);
            // Stored as text in 24-hour form, so seconds added by the adjust helpers are kept.
            System.String timestamp = adjustedTime.ToString("yyyy-MM-dd HH:mm:ss");
            System.String approved = "";
            System.Int32 reasonCodeId = 0;
            System.String reasonCodeDescription = null;
            System.Int32 netCovers = 0;
            System.Int32 reasonCodeCategoryId = 0;
            System.Int32 reasonCodeCategoryTypeId = 0;
            System.Int32 reasonCodeCategoryTypeGroupId = 0;
            System.String subTypeDescription = "";
            System.Int32 versionNumber = 0;
            System.Double grossSalesAmount = 0;
            System.Decimal netSalesAmount = 0;
            System.Int64 payReference = 0;
            Brinofen.BusinessObjects.LiveLink.SalesList transactionRecords = new Brinofen.BusinessObjects.LiveLink.SalesList();
            // The header record: TransactionHeader type with Start subtype, zero amounts, no
            // operator, and "Generated SOD" as its description.
            Sales sod = new Sales(0, EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.TransactionHeader), transactionId, EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.Start), entityId, shiftNumber
                , timestamp, grossSalesAmount, netSalesAmount, operatorId
                , operatorName, approved, netCovers, 0, EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.Start), versionNumber, reasonCodeId, reasonCodeCategoryId, reasonCodeCategoryTypeId
                , subTypeDescription, posTimeStamp, "Generated SOD", workstationId, reasonCodeCategoryTypeGroupId, reasonCodeDescription, payReference, businessDate, 0, 0);

            transactionRecords.AddSalesRecord(sod);

            // The copy becomes the SalesSummary/Start record, which IsSODCreated searches for;
            // both records go into the same list and are submitted together.
            Sales sod2 = new Sales(sod);

            sod2.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesSummary);
            sod2.RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.Start);
            sod2.SubTypeDescription = "Generated SOD";
            transactionRecords.Add(sod2);
            Submit(transactionRecords);
        }

        /// <summary>
        /// Mirror of the SOD writer using the DayEnd ID and End subtype. Dates strictly before the
        /// first day-close date are skipped, so a date equal to it is still processed.
        /// </summary>
        private static void CreateEOD(DateTime businessDate, DateTime endTime)
        {
            if (businessDate < SalesMainService.GetFirstDayCloseDate())
                return; // There is no SOD to link up with if this is an older date.

            if (IsEODCreated(businessDate))
            {
                return;
            }

            System.Int32 entityId = StoreInfoService.GetEntityId();
            DateTime posTimeStamp = System.DateTime.Now;
            System.Int64 transactionId = RadiantServices.GetTransactionIDForBusinessDate(RadiantServices.LiteSumTranType.DayEnd, businessDate);
            System.Int64 workstationId = transactionId;
            System.Int32 shiftNumber = 0;
            System.Int32 operatorId = 0;
            System.String operatorName = "";
            // The given end time may be pushed after the day's last transaction and then pulled
            // before the next day's open; see GetAdjustedEODTime.
            DateTime adjustedTime = GetAdjustedEODTime(businessDate, endTime);
            System.String timestamp = adjustedTime.ToString("yyyy-MM-dd HH:mm:ss");
            System.String approved = "";
            System.Int32 reasonCodeId = 0;
            System.String reasonCodeDescription = null;
            System.Int32 netCovers = 0;
            System.Int32 reasonCodeCategoryId = 0;
            System.Int32 reasonCodeCategoryTypeId = 0;
            System.Int32 reasonCodeCategoryTypeGroupId = 0;
            System.String subTypeDescription = "";
            System.Int32 versionNumber = 0;
            System.Double grossSalesAmount = 0;
            System.Decimal netSalesAmount = 0;
            System.Int64 payReference = 0;
            Brinofen.BusinessObjects.LiveLink.SalesList transactionRecords = new Brinofen.BusinessObjects.LiveLink.SalesList();
            Sales eod = new Sales(0, EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.TransactionHeader), transactionId, EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.End), entityId, shiftNumber
                , timestamp, grossSalesAmount, netSalesAmount, operatorId
                , operatorName, approved, netCovers, 0, EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.End), versionNumber, reasonCodeId, reasonCodeCategoryId, reasonCodeCategoryTypeId
                , subTypeDescription, posTimeStamp, "Generated EOD", workstationId, reasonCodeCategoryTypeGroupId, reasonCodeDescription, payReference, businessDate, 0, 0);

            transactionRecords.AddSalesRecord(eod);

            // The SalesSummary/End copy is the record IsEODCreated searches for.
            Sales eod2 = new Sales(eod);
            eod2.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesSummary);
            eod2.RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.End);
            eod2.SubTypeDescription = "Generated EOD";
            transactionRecords.Add(eod2);
            Submit(transactionRecords);
        }

        /// <summary>
        /// Writes the whole list in one SQL transaction. If a record with the list's entity, date,
        /// register, transaction ID and sequence number already exists, the list is inserted again
        /// with the last version plus one. Any exception, including a failure to begin the
        /// transaction, is logged, rolled back and rethrown as MxException from the finally block.
        /// A null list does nothing.
        /// </summary>
        private static void Submit(SalesList transactionRecords)
        {
            bool blTranComplete = true;
            SqlTransaction transaction = null;

            if (transactionRecords != null)
            {
                try
                {

                    
                    // Start the transaction as close to the inserts as possible.
                    if ((transaction = DataHelper.BeginTransaction()) == null)
                    {
                        throw new MxException("Failed to begin SQL transaction. Critical error!");

                    }

                   

                    // The lookup runs inside the same transaction as the insert, so it sees only
                    // what this transaction can see.
                    if (null == SalesMainService.GetRecordBySequenceNo(transactionRecords.EntityID, transactionRecords.BusinessDate
                      , transactionRecords.RegisterID, transactionRecords.TransactionID
                      , transactionRecords.SequenceNo, transaction))
                    {
                        
                        SalesMainService.InsertSalesMain(transactionRecords, transaction);

                    }
                    else
                    {
                        
                        int version = 0;
                        // Example: if the last stored version is 2, every record in the list is
                        // set to version 3 before the insert.
                        version = SalesMainService.GetLastTransactionVersion(transactionRecords.EntityID, transactionRecords.BusinessDate
                            , transactionRecords.RegisterID, transactionRecords.TransactionID, transaction);

                        version++;

                        transactionRecords.SetVersionNumber(version);

                        SalesMainService.InsertSalesMain(transactionRecords, transaction);
                    }

                    
                   
                    
                }
                catch (Exception error)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Exception,
                  "Exception occurred inserting transaction records. Exception: {0}", error.ToString());

                    // Marks the failure so the finally block rolls back instead of committing; the
                    // MxException thrown there does not carry the logged exception.
                    blTranComplete = false;
                }
                finally
                {
                    if (blTranComplete)
                        DataHelper.CommitTransaction(transaction);
                    else
                    {
                        DataHelper.RollbackTransaction(transaction);
                        throw new MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }

            }


        }

        public static DateTime GetAdjustedTransactionTimeForBusinessDay(DateTime businessDate, DateTime pollDate)
        {
            //LL-3157 If configured, make sure that the transactions get imported as part of the business date 
            DateTime adjustedImportDateTime = pollDate;

            // When the flag is off, the poll date is returned unchanged and no lookups are made.
            if (RadiantConfiguration.RadiantAdjustTransactionTimeForBusinessDay)
            {
                DateTime? nextDayOpenTime = SalesMainService.GetNextDayOpenTime(businessDate);
                DateTime? thisDayCloseTime = SalesMainService.GetPreviousDayCloseTime(businessDate);
                DateTime? thisDayOpenTime = SalesMainService.GetOpenTime(businessDate);
                DateTime? thisDayCloseTime2 = SalesMainService.GetCloseTime(businessDate);

                /*
                    Keep the transaction time inside the business date: move it two seconds before
                    the next day's open time or this day's close time if it is not earlier than them,
                    and one second after the previous day's close time or this day's open time if it
                    is earlier than them.
                 */

                if (nextDayOpenTime != null && nextDayOpenTime <= adjustedImportDateTime)
                    adjustedImportDateTime = ((DateTime)nextDayOpenTime).AddSeconds(-2);

                // The upper bounds are applied before the lower bounds, so when they conflict the
                // last matching lower bound decides. Example: a poll time of 23:00 with a close
                // time of 22:00 becomes 21:59:58, unless an open or close bound later than that
                // then raises it again.
                if (thisDayCloseTime2 != null && thisDayCloseTime2 <= adjustedImportDateTime)
                    adjustedImportDateTime = ((DateTime)thisDayCloseTime2).AddSeconds(-2);

                if (thisDayCloseTime != null && thisDayCloseTime > adjustedImportDateTime)
                    adjustedImportDateTime = ((DateTime)thisDayCloseTime).AddSeconds(1);

                if (thisDayOpenTime != null && thisDayOpenTime > adjustedImportDateTime)
                    adjustedImportDateTime = ((DateTime)thisDayOpenTime).AddSeconds(1);


            }

            return adjustedImportDateTime;
        }

        /// <summary>
        /// Example: an end time of 22:00 with a last transaction at 22:10 becomes 22:10:02. If the
        /// next day opened at 22:08, the second check then gives 22:07:59, so the next-day bound
        /// wins over the last-transaction bound.
        /// </summary>
        private static DateTime GetAdjustedEODTime(DateTime businessDate, DateTime timeStamp)
        {
            /*
             * EOD cannot be timestamped with for a time after the first transaction of next
             * SOD, Live Link will display an error message in status report, so we just make sure
             * for a residual transactions, EOD will fall behind it.
             * 
             * EOD may be timestamped with a future time which Live link does not record, so 
             * make sure EOD does not fall out past the future transaction of the nxt business day
             */

            DateTime adjustedTimestamp = timeStamp;

            DateTime? lastTransactionTime = SalesMainService.GetLastTransactionTime(businessDate);
                if (lastTransactionTime!=null && lastTransactionTime > adjustedTimestamp)
                    adjustedTimestamp = ((DateTime)lastTransactionTime).AddSeconds(2);

                DateTime? nextDayOpenTime = SalesMainService.GetNextDayOpenTime(businessDate);
                if (nextDayOpenTime != null && nextDayOpenTime < adjustedTimestamp)
                    adjustedTimestamp = ((DateTime)nextDayOpenTime).AddSeconds(-1);

           

            return adjustedTimestamp;
        }
    


        /// <summary>
        /// Example: a start of 05:00 with a previous-day last transaction at 05:30 becomes
        /// 05:30:02. With no previous-day transaction, the time is kept when adjustTimeStamp is
        /// false and replaced by the businessDate value when it is true.
        /// </summary>
        private static DateTime GetAdjustedSODTime(DateTime businessDate, DateTime timeStamp,bool adjustTimeStamp)
        {
            DateTime adjustedTimestamp = timeStamp;

          
            /* SOD cannot be timeStamped with
             * a time prior to the a previous business date EOD if there is any 
             * We get the latest transaction of the previous date
             * if that exists
             * if not we use the start date stamp of the business date in process
             * if the flag is set
             */
            DateTime? lastTransactionTime = SalesMainService.GetPreviousDayLastTransactionTime(businessDate);
            if (lastTransactionTime == null && adjustTimeStamp)
                adjustedTimestamp = businessDate;
            else if (lastTransactionTime!=null && lastTransactionTime >= adjustedTimestamp)
                    adjustedTimestamp = ((DateTime)lastTransactionTime).AddSeconds(2);

            return adjustedTimestamp;
        }      

        /// <summary>
        /// Checks for the SalesSummary/Start record that CreateSOD writes, for this store entity
        /// and date; the header record is not what is checked.
        /// </summary>
        private static Boolean IsSODCreated(DateTime businessDate)
        {
            Int32 entityId = StoreInfoService.GetEntityId();
            string sRecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesSummary);
           
            string sSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.Start);
            if (SalesMainService.CheckExists(entityId, businessDate,sRecordType, sSubType))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Checks for the SalesSummary/End record that CreateEOD writes, for this store entity and
        /// date.
        /// </summary>
        private static Boolean IsEODCreated(DateTime businessDate)
        {
            Int32 entityId = StoreInfoService.GetEntityId();
            string sRecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesSummary);
            string sSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.End);
            if (SalesMainService.CheckExists(entityId, businessDate,sRecordType, sSubType))
            {
                return true;
            }
            return false;
        }
    }

}
