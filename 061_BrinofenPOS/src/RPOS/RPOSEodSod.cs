/*
 * Records start-of-day (SOD) and end-of-day (EOD) markers in the sales tables for the current
 * store entity. The entry points take either a batch of sales transactions or a business-unit
 * status document. Each path rejects stale or already-posted days, turns the event time into a
 * transaction ID, and clamps a poll time between neighbouring days' activity. It then builds a
 * header record followed by a control record, plus validation records for EOD. Submit writes the
 * list inside one SQL transaction, inserting only when no record with the same transaction key
 * exists, and rolls back and throws on any failure.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using RENVATEC.Utilities;

using LiveHeat = Brinofen.POS.RPOS.EODToEI;
using LiveTran = Brinofen.POS.RPOS.TranToEI;
using LiveBusiness = Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.RPOS
{
    public static class RPOSEodSod
    {
        /// <summary>
        /// True when a control record with the SOD subtype already exists for this store entity and
        /// business date; this is the guard that keeps repeated SOD calls for one day from posting
        /// again.
        /// </summary>
        static bool IsSODCreated(DateTime businessDate)
        {
            var entityId = StoreInfoService.GetEntityId();
            var recType = EnumUtils<LiveBusiness.SalesRecordType>.GetClassName(LiveBusiness.SalesRecordType.ControlRecord);
            var recSubType = EnumUtils<LiveBusiness.ControlRecordSubType>.GetClassName(LiveBusiness.ControlRecordSubType.SOD);
            return SalesMainService.CheckExists(entityId, businessDate, recType, recSubType);
        }
        /// <summary>
        /// Same lookup as IsSODCreated, but for the EOD control subtype.
        /// </summary>
        static bool IsEODCreated(DateTime businessDate)
        {
            var entityId = StoreInfoService.GetEntityId();
            var recType = EnumUtils<LiveBusiness.SalesRecordType>.GetClassName(LiveBusiness.SalesRecordType.ControlRecord);
            var recSubType = EnumUtils<LiveBusiness.ControlRecordSubType>.GetClassName(LiveBusiness.ControlRecordSubType.EOD);
            return SalesMainService.CheckExists(entityId, businessDate, recType, recSubType);
        }

        /// <summary>
        /// The ID is the raw tick count (100-nanosecond units since 0001-01-01), so two events at
        /// the same instant share an ID. Callers pass the unadjusted event time, so the ID and the
        /// adjusted poll date can differ.
        /// </summary>
        static long GetTransactionIDFromTime(DateTime time)
        {
            return time.Ticks;
        }

        /// <summary>
        /// Clamps the EOD time so it falls after the day's last sale but before the next day opens.
        /// The second clamp runs after the first, so it wins when the two conflict: an EOD at 23:30
        /// with a last sale at 23:59:59 moves to 00:00:01, and a next-day open of 00:00:00 then
        /// pulls it back to 23:59:59.
        /// </summary>
        static DateTime GetAdjustedEODTime(DateTime businessDate, DateTime timeStamp)
        {
            // Check if EOD Time stamp is less than the last transaction time.
            // If so, set EOD Time stamp 2 seconds after last transaction time.
            var adjustedTimeStamp = timeStamp;
            var lastTransactionTime = SalesMainService.GetLastTransactionTime(businessDate);
            if (lastTransactionTime.HasValue == true && lastTransactionTime.Value > adjustedTimeStamp)
            {
                adjustedTimeStamp = lastTransactionTime.Value.AddSeconds(2);
            }

            // Check if EOD Time stamp is greater than the next day open time.
            // If so set EOD Time stamp 1 second before next day open time.
            var nextDayOpenTime = SalesMainService.GetNextDayOpenTime(businessDate);
            if (nextDayOpenTime.HasValue && nextDayOpenTime.Value < adjustedTimeStamp)
            {
                adjustedTimeStamp = nextDayOpenTime.Value.AddSeconds(-1);
            }
            
            return adjustedTimeStamp;
        }

        /// <summary>
        /// Keeps SOD after the previous business day's last transaction. A time at or before that
        /// transaction becomes it plus 2 seconds: a last sale at 07:59:58 and an SOD at 07:59:00
        /// give 08:00:00. When there is no previous-day transaction and adjustTimeStamp is set, the
        /// business date value itself is used as the time; every call shown passes true.
        /// </summary>
        static DateTime GetAdjustedSODTime(DateTime businessDate, DateTime timeStamp, bool adjustTimeStamp)
        {
            // Check if SOD Time stamp is less than the previous day last transaction time.
            // If so, set SOD Time stamp 2 seconds after the previous day's last transaction time.
            var adjustedTimeStamp = timeStamp;
            var previousDayLastTransactionTime = SalesMainService.GetPreviousDayLastTransactionTime(businessDate);
            if (!previousDayLastTransactionTime.HasValue && adjustTimeStamp)
            {
                adjustedTimeStamp = businessDate;
            }
            else if (previousDayLastTransactionTime.HasValue && previousDayLastTransactionTime.Value >= adjustedTimeStamp)
            {
                adjustedTimeStamp = previousDayLastTransactionTime.Value.AddSeconds(2);
            }

            return adjustedTimeStamp;
        }

        /// <summary>
        /// Takes the SOD time from the earliest TransactionStartTime in the batch but the business
        /// day from the first transaction only, so one batch yields at most one SOD attempt.
        /// Returns without work when the batch is null or empty, or as soon as the first day is
        /// found to already have an SOD.
        /// </summary>
        public static void CreateSOD(LiveTran.LHTranBatchActiveStore_SalesTransaction[] transactions)
        {
            if (transactions == null || transactions.Length == 0) return;

            // Get the start time and business day from the first record.
            DateTime startTime = DateTime.MaxValue, businessDay = DateTime.MinValue;
            foreach (var tran in transactions)
            {
                // Get smallest start time.
                if (tran.TransactionStartTime < startTime) startTime = tran.TransactionStartTime;

                // Check if SOD is already created.
                if (businessDay == DateTime.MinValue)
                {
                    businessDay = tran.BusinessDay;
                    if (IsSODCreated(businessDay)) return;
                }
            }

            // Both sentinels must have moved off their MaxValue/MinValue starting points before an
            // SOD is attempted.
            if (startTime != DateTime.MaxValue && businessDay != DateTime.MinValue)
            {
                CreateSOD(businessDay, startTime, true);
            }
        }
        /// <summary>
        /// Acts only on status documents whose StatusCode is "SOD" in any letter case. BusinessDate
        /// and Timestamp are parsed with DateTime.Parse under the current culture, so an
        /// unparseable string throws FormatException to the caller.
        /// </summary>
        public static void CreateSOD(LiveHeat.RadiantDocumentBUStatus buStatus)
        {
            if (buStatus == null || string.Compare(buStatus.StatusCode, "SOD", StringComparison.OrdinalIgnoreCase) != 0) return;
            CreateSOD(DateTime.Parse(buStatus.BusinessDate), DateTime.Parse(buStatus.Timestamp), true);
        }
        /// <summary>
        /// EOD counterpart of the status-document overload; it also forwards the document's
        /// checksum entries so they become validation records.
        /// </summary>
        public static void CreateEOD(LiveHeat.RadiantDocumentBUStatus buStatus)
        {
            if (buStatus == null || string.Compare(buStatus.StatusCode, "EOD", StringComparison.OrdinalIgnoreCase) != 0) return;
            CreateEOD(DateTime.Parse(buStatus.BusinessDate), DateTime.Parse(buStatus.Timestamp), buStatus.CheckSumData);
        }

        /// <summary>
        /// Skips a business day that is not newer than the latest opened day: a latest open on day
        /// N rejects day N and earlier. It then skips a day that already has an SOD, so a repeated
        /// call for the same day posts nothing.
        /// </summary>
        static void CreateSOD(DateTime businessDay, DateTime startTime, bool adjustTimeStamp)
        {
            // Check if SOD will have old business day.
            var latestDayOpenDate = SalesMainService.GetLatestDayOpenDate();
            if (latestDayOpenDate.HasValue && businessDay <= latestDayOpenDate.GetValueOrDefault())
            {
                return;
            }

            // Check if already posted.
            if (IsSODCreated(businessDay)) return;

            // Taken from the caller's start time before adjustment.
            var sodTransactionId = GetTransactionIDFromTime(startTime);

            // Adjust time
            var sodTime = GetAdjustedSODTime(businessDay, startTime, adjustTimeStamp);

            // 24-hour format with no fractional seconds; the adjusted time reaches the records
            // only through this string.
            var pollDate = sodTime.ToString("yyyy-MM-dd HH:mm:ss");

            // Create records to submit.
            var transactionRecords = new LiveBusiness.SalesList();
            // Header record. The control record below is built from it through new Sales(sales),
            // with RecordType and RecordSubType overridden, so both carry the same transaction ID,
            // entity, poll date and business day as set here.
            var sales = new LiveBusiness.Sales()
            {
                RecordType = EnumUtils<LiveBusiness.SalesRecordType>.GetClassName(LiveBusiness.SalesRecordType.Header),
                TransactionID = sodTransactionId,
                RecordSubType = EnumUtils<LiveBusiness.HeaderRecordSubType>.GetClassName(LiveBusiness.HeaderRecordSubType.StartOfDay),
                EntityID = StoreInfoService.GetEntityId(),
                PollDate = pollDate,
                DateAdded = DateTime.Now,
                SubTypeDescription = EnumUtils<LiveBusiness.ControlRecordSubType>.GetClassName(LiveBusiness.ControlRecordSubType.SOD),
                POSTransactionID = sodTransactionId,
                SyncToken = null,
                ClerkName = string.Empty,
                CustomerID = string.Empty,
                PLUCode = string.Empty,
                PriceLevel = string.Empty,
                BusinessDay = businessDay
            };
            transactionRecords.AddSalesRecord(sales);

            // Create SOD end.
            transactionRecords.Add(new LiveBusiness.Sales(sales)
            {
                RecordType = EnumUtils<LiveBusiness.SalesRecordType>.GetClassName(LiveBusiness.SalesRecordType.ControlRecord),
                RecordSubType = EnumUtils<LiveBusiness.ControlRecordSubType>.GetClassName(LiveBusiness.ControlRecordSubType.SOD)
            });

            Submit(transactionRecords);
        }

        /// <summary>
        /// Unlike the SOD check, this rejects only days strictly earlier than the first closed day,
        /// so a day equal to it still reaches the already-posted check. It then builds header and
        /// control records as CreateSOD does and appends one validation record per checksum entry.
        /// </summary>
        static void CreateEOD(DateTime businessDay, DateTime endTime, LiveHeat.RadiantDocumentBUStatusCheckSumData[] checkSumData)
        {
            // Check if EOD will have a new business day.
            var firstDayCloseDate = SalesMainService.GetFirstDayCloseDate();
            if (firstDayCloseDate.HasValue && businessDay < firstDayCloseDate.GetValueOrDefault())
            {
                return;
            }

            // Check if already posted.
            if (IsEODCreated(businessDay)) return;

            var eodTransactionId = GetTransactionIDFromTime(endTime);

            // Adjust time
            var eodTimeStamp = GetAdjustedEODTime(businessDay, endTime);

            var pollDate = eodTimeStamp.ToString("yyyy-MM-dd HH:mm:ss");

            // Create records to submit.
            var transactionRecords = new LiveBusiness.SalesList();
            var sales = new LiveBusiness.Sales()
            {
                RecordType = EnumUtils<LiveBusiness.SalesRecordType>.GetClassName(LiveBusiness.SalesRecordType.Header),
                TransactionID = eodTransactionId,
                RecordSubType = EnumUtils<LiveBusiness.HeaderRecordSubType>.GetClassName(LiveBusiness.HeaderRecordSubType.DayEnd),
                EntityID = StoreInfoService.GetEntityId(),
                PollDate = pollDate,
                DateAdded = DateTime.Now,
                SubTypeDescription = EnumUtils<LiveBusiness.ControlRecordSubType>.GetClassName(LiveBusiness.ControlRecordSubType.EOD),
                POSTransactionID = eodTransactionId,
                SyncToken = null,
                ClerkName = string.Empty,
                CustomerID = string.Empty,
                PLUCode = string.Empty,
                PriceLevel = string.Empty,
                BusinessDay = businessDay
            };
            transactionRecords.AddSalesRecord(sales);

            // Create EOD end.
            transactionRecords.Add(new LiveBusiness.Sales(sales)
            {
                RecordType = EnumUtils<LiveBusiness.SalesRecordType>.GetClassName(LiveBusiness.SalesRecordType.ControlRecord),
                RecordSubType = EnumUtils<LiveBusiness.ControlRecordSubType>.GetClassName(LiveBusiness.ControlRecordSubType.EOD)
            });

            // Validation info
            if (checkSumData != null && checkSumData.Length > 0)
            {
                // Each checksum entry becomes an EmployeeShift validation record labelled
                // GrossSalesWithoutTaxTotal. The quantity is parsed with the current culture and
                // the amount with the invariant culture. A bad number throws before Submit, so
                // nothing is written for this EOD.
                foreach (var cks in checkSumData)
                {
                    transactionRecords.Add(new LiveBusiness.Sales(sales)
                    {
                        RecordType = EnumUtils<LiveBusiness.SalesRecordType>.GetClassName(LiveBusiness.SalesRecordType.ValidationRecord),
                        RecordSubType = EnumUtils<LiveBusiness.ValidationRecordSubType>.GetClassName(LiveBusiness.ValidationRecordSubType.EmployeeShift),
                        PLUCodeID = 0,
                        PLUCode = "GrossSalesWithoutTaxTotal",
                        PollCount = double.Parse(cks.GrossTransQty),
                        PollAmount = decimal.Parse(cks.ItemGrossSoldAmt, System.Globalization.CultureInfo.InvariantCulture)
                    });
                }
            }

            Submit(transactionRecords);
        }

        /// <summary>
        /// Writes the list as one unit. It begins a SQL transaction and inserts through
        /// InsertSalesMain only when GetRecordByTransaction finds nothing for the list's entity,
        /// business date, register and transaction ID, then commits. When a record already exists,
        /// the transaction still commits with nothing inserted. Any exception is logged, rolled
        /// back in finally and replaced by a new MxException, so callers see the failure but not
        /// the original exception type.
        /// </summary>
        static void Submit(LiveBusiness.SalesList transactionRecords)
        {
            var commit = true;
            System.Data.SqlClient.SqlTransaction sqlTransaction = null;
            // A null list returns before any SQL transaction is begun.
            if (transactionRecords == null) return;
            try
            {
                // Create transaction based on tran type.
                if ((sqlTransaction = DataHelper.BeginTransaction()) == null)
                {
                    throw new MxException("Failed to begin SQL transaction. Critical error!");
                }

                // check if there is already an existing record.
                if (null == SalesMainService.GetRecordByTransaction(transactionRecords.EntityID, transactionRecords.BusinessDate, transactionRecords.RegisterID, transactionRecords.TransactionID, sqlTransaction))
                {
                    SalesMainService.InsertSalesMain(transactionRecords, sqlTransaction);
                }
            }
            catch (Exception e)
            {
                MxLogger.LogError(MxLogger.LogCategory.Exception, "Exception occurred inserting transaction records. Exception: {0}",
                                new object[] { e.ToString() });
                commit = false;
            }
            finally
            {
                // Commit or rollback.
                if (commit)
                {
                    DataHelper.CommitTransaction(sqlTransaction);
                }
                else
                {
                    DataHelper.RollbackTransaction(sqlTransaction);
                    throw new MxException("Failed to submit SQL transaction. Critical error!");
                }
            }
        }
    }
}
