/*
 * Imports Obrerix till data as sales entries: each ProcessData pass chooses a look-back window and
 * then walks every business day from its start through today. For each day it collects the cashier
 * shifts that have no CashierClose sync transaction yet, imports no-sale, pickup, loan and
 * closed-check records, and inserts the collected shifts. It then adds either the day-close
 * readings and deletions or, in system-business-day mode, the deletions alone. Every record is
 * converted with ToSalesMain and passed to SalesMainService.Insert. The only state kept between
 * passes is _firstTimeRun and the service type mapping prepared in the constructor.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using RENVATEC.Utilities;
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Common;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.POS.Obrerix.Data;
using Brinofen.POS.Obrerix.Services;
using ReportService = Brinofen.POS.Obrerix.Services.ReportService;

namespace Brinofen.POS.Obrerix
{
    public class ObrerixPos : PosCommonBase
    {
        private readonly SalesMainService _salesMainService = new SalesMainService();
        private readonly ReportService _reportService = new ReportService();
        private readonly CheckService _checkService = new CheckService(new CheckRepository(), new DetailRepository());
        private readonly CashierShiftService _cashierShiftService = new CashierShiftService();
        /// <summary>
        /// Cleared once the first ProcessData pass returns, so only that first pass uses the
        /// on-start look-back.
        /// </summary>
        private bool _firstTimeRun = true;

        public ObrerixPos()
        {
            // GetServiceType in ProcessChecks uses the mapping prepared here to set
            // SalesServiceType on each check.
            PrepareServiceTypeMappings(ObrerixConfiguration.ObrerixServiceTypeMappings);
        }

        public override string PosName
        {
            get { return PosConst.PosName; }
        }

        public override bool GatewayEnabled
        {
            get { return ObrerixConfiguration.ObrerixGatewayEnabled; }
        }

        public override int PollInterval
        {
            get { return ObrerixConfiguration.ObrerixPollInterval; }
        }

        /// <summary>
        /// Walks the business days from today minus dayToProcess through today, inclusive; with
        /// dayToProcess 2 that is three days. Each day runs in its own try block, so an exception
        /// is logged and the walk moves on to the next day. totalChecksProcessed adds up across all
        /// days for the closing status message.
        /// </summary>
        private void ProcessData(int entityId, int dayToProcess)
        {
            int totalChecksProcessed = 0;

            var minimumDateString = ObrerixConfiguration.ObrerixDoNotProcessBefore;
            var minimumDate = new DateTime(2000, 1, 1);
            DateTime.TryParse(minimumDateString, out minimumDate);

            var currentDate = DateTime.Now.Date;
            var tempDate = currentDate.AddDays(-1 * dayToProcess);

            //Ensures the starting date is not prior to the minimum date
            tempDate = tempDate < minimumDate ? minimumDate : tempDate;

            RaiseStatusChanged("", "Checking previous days for missing checks");
            // The start is already clamped to the minimum date, so when that date is later than
            // today the loop body never runs and only the two status messages are raised.
            for (DateTime businessDay = tempDate;
                businessDay <= currentDate;
                businessDay = businessDay.AddDays(1))
            {
                try
                {
                    var tempBusinessDay = businessDay;
                    // The day's sales and cashier closes are imported before the day-close or
                    // summary step below.
                    ProcessPerDay(entityId, tempBusinessDay, ref totalChecksProcessed);

                    if (ObrerixConfiguration.ObrerixDayCloseUseSystemBusinessDay)
                    {
                        var liveLinkBusinessDay = SyncService.GetCurrentBusinessDayInSystem();
                        // The comparison is strict, so the system's current business day N is left
                        // out; N gets its summary deletions only on a pass made after the system
                        // has moved past N, while N is still inside the look-back window.
                        if (tempBusinessDay < liveLinkBusinessDay)
                        {
                            ProcessSummaryInfo(entityId, tempBusinessDay);
                        }
                    }
                    else
                    {
                        // The from and to dates are the same, so only the day being walked is
                        // fetched; when no record is found, nothing is inserted for the day close.
                        var dayCloseList = SyncService.GetDayCloseRecords(tempBusinessDay, tempBusinessDay);
                        ProcessDayClose(entityId, dayCloseList);
                    }
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Process,
                        "Exception occurred when process Obrerix data for business date:[{0:yyyy-MM-dd}]. Exception: {1}",
                        businessDay, ex.ToString());
                }
            }

            RaiseStatusChanged("", "Importing Obrerix data complete [" + totalChecksProcessed + " check(s)]");
        }

        private void ProcessSummaryInfo(int entityId, DateTime tempDate)
        {
            // Builds a DayClose from the business day and that day's latest transaction time,
            // which ReportService stamps as the poll date on each deletion line; this path imports
            // no readings.
            var latestTransactionDateInOneDay =
                ReportRepository.GetLatestTransactionDateInOneDay(tempDate.Date);
            var dayClose = new DayClose(tempDate.Date, latestTransactionDateInOneDay);
            ProcessDeletion(entityId, dayClose);
        }

        private void ProcessPerDay(int entityId, DateTime businessDay, ref int totalChecksProcessed)
        {
            var cashierShiftList = _cashierShiftService.GetCashierShiftByBusinessDay(businessDay);

            // Leaves out any shift whose TransactionId already has a sync transaction of subtype
            // CashierClose.
            var notYetProcessCashierShift = new CashierShiftList();
            notYetProcessCashierShift
                .AddRange(cashierShiftList.Where(x => !SyncService
                    .GetSyncTransactionByTypeAndId(PosConst.RecordSubType_CashierClose, x.TransactionId).Any()));

            ProcessSalesPerDay(entityId, businessDay, ref totalChecksProcessed);

            foreach (var cashierShift in notYetProcessCashierShift)
            {
                // This loop has no try block: a failing insert throws to the per-day catch in
                // ProcessData, which skips the remaining shifts and the day-close step for that
                // day.
                _salesMainService.Insert(cashierShift.ToSalesMain(entityId), true);
            }
        }

        /// <summary>
        /// Each day-close record yields, in this order, the day close, the opening reading, the
        /// closing reading and the deletion lines. Only ProcessData catches exceptions, so a
        /// failure here also stops the remaining records of that day.
        /// </summary>
        private void ProcessDayClose(int entityId, DayCloseList dayCloseList)
        {
            foreach (var dayClose in dayCloseList)
            {
                _salesMainService.Insert(dayClose.ToSalesMain(entityId), true);

                var openingReading = _reportService.GetOpeningReading(dayClose);
                _salesMainService.Insert(openingReading.ToSalesMain(entityId), true);

                var closingReading = _reportService.GetClosingReading(dayClose);
                _salesMainService.Insert(closingReading.ToSalesMain(entityId), true);

                ProcessDeletion(entityId, dayClose);
            }
        }

        /// <summary>
        /// Inserts all before-deletion lines and then all after-deletion lines; ReportService has
        /// already dropped lines whose count and amount are both zero.
        /// </summary>
        private void ProcessDeletion(int entityId, DayClose dayClose)
        {
            var deletionBeforePerCashier = _reportService.GetDeletionBeforePerCashierList(dayClose);
            foreach (var deletionBefore in deletionBeforePerCashier)
            {
                _salesMainService.Insert(deletionBefore.ToSalesMain(entityId), true);
            }

            var deletionAfterPerCashier = _reportService.GetDeletionAfterPerCashierList(dayClose);
            foreach (var deletionAfter in deletionAfterPerCashier)
            {
                _salesMainService.Insert(deletionAfter.ToSalesMain(entityId), true);
            }
        }

        /// <summary>
        /// Purges using the configured ObrerixDaysBeforeObsolete, together with
        /// LiveLinkConfiguration.MaximumDeleteRowCount.
        /// </summary>
        public override void PurgeOldData(int daysBeforeObsolete)
        {
            SyncService.DeleteMxTransactionObsoleteData(
                ObrerixConfiguration.ObrerixDaysBeforeObsolete,
                LiveLinkConfiguration.MaximumDeleteRowCount);
        }

        /// <summary>
        /// Chooses the look-back: the on-start setting on the first pass; on later passes, the
        /// business-day-changed setting when SyncService has a day-close record from yesterday
        /// through today, and otherwise the every-process setting. With the defaults that gives 14,
        /// then 7 or 2.
        /// </summary>
        public override void ProcessData(int entityId)
        {
            var dayToProcess = ObrerixConfiguration.ObrerixPreviousDaysToCheckEveryProcess;

            if (_firstTimeRun)
            {
                dayToProcess = ObrerixConfiguration.ObrerixPreviousDaysToCheckOnLivelinkStart;
            }
            else
            {
                var toDate = DateTime.Now.Date;
                var fromDate = toDate.AddDays(-1);

                var dayCloseList = SyncService.GetDayCloseRecords(fromDate, DateTime.Now.Date);
                if (dayCloseList.Any())
                {
                    dayToProcess = ObrerixConfiguration.ObrerixPreviousDaysToCheckOnBusinessDayChanged;
                }
            }

            ProcessData(entityId, dayToProcess);
            // Set only after the walk returns, so a pass that throws outside the per-day catch
            // leaves the next pass on the on-start window.
            _firstTimeRun = false;
        }

        #region Legacy

        /// <summary>
        /// Imports no-sale, pickup and loan records before closed checks. Their count appears only
        /// in a status message; only the closed-check count is added to totalChecksProcessed.
        /// </summary>
        private void ProcessSalesPerDay(int entityId, DateTime businessDay, ref int totalChecksProcessed)
        {
            int totalChecksPerDate = 0;
            int totalNoneChecksPerDate = 0;
            RaiseStatusChanged("", "Importing Obrerix data [" + businessDay.ToString("dd-MMM-yyyy") + "]");

            // none checks
            totalNoneChecksPerDate += ProcessNoSales(entityId, businessDay);
            totalNoneChecksPerDate += ProcessPickup(entityId, businessDay);
            totalNoneChecksPerDate += ProcessLoan(entityId, businessDay);

            // closed checks
            totalChecksPerDate = ProcessChecks(entityId, businessDay);

            RaiseStatusChanged("", "Number of checks processed: " + totalChecksPerDate);
            RaiseStatusChanged("", "Number of none checks processed: " + totalNoneChecksPerDate);
            totalChecksProcessed = totalChecksProcessed + totalChecksPerDate;
        }

        private int ProcessChecks(int entityId, DateTime businessDay)
        {
            var totalChecksPerDate = 0;
            // Computed once per day and uppercased to match the uppercased ServiceType in the
            // exclusion test below.
            var serviceTypeExclusion = ObrerixConfiguration.ObrerixServiceTypeExclusions.ToUpper().Split(',');
            var checkList = _checkService.GetClosedChecksByDay(businessDay);

            foreach (var check in checkList)
            {
                try
                {
                    // Each closed check is reloaded by chk_seq to get its detail; a null result is
                    // logged and skipped without being counted.
                    var checkWithDetail = _checkService.GetCheckByCheckSeq(check.chk_seq);
                    if (checkWithDetail == null)
                    {
                        MxLogger.LogError(MxLogger.LogCategory.Process,
                            "ObrerixPos.ProcessSalesPerDay error : checkWithDetail is null. Check sequence : {0}",
                            check.chk_seq);
                        continue;
                    }

                    // Exclusion tests the till ServiceType before it is mapped to
                    // SalesServiceType.
                    if (serviceTypeExclusion.Contains(checkWithDetail.ServiceType.ToUpper())) continue;

                    checkWithDetail.SalesServiceType = GetServiceType(checkWithDetail.ServiceType);
                    _salesMainService.Insert(checkWithDetail.ToSalesMain(entityId), true);
                    // Incremented only after the insert returns, so a check whose insert throws is
                    // logged by the catch below and not counted.
                    totalChecksPerDate++;
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.Process,
                        "Exception occurred processing sales records for business date:[{0:yyyy-MM-dd}]. Exception: {1}",
                        businessDay, ex.ToString());
                }
            }

            return totalChecksPerDate;
        }

        /// <summary>
        /// Uses two levels of catch: a failure while fetching logs the error and returns the count
        /// reached so far, and a failure on one record logs it and moves on to the next. Only
        /// inserts that returned are counted. ProcessLoan and ProcessNoSales follow the same
        /// pattern.
        /// </summary>
        private int ProcessPickup(int entityId, DateTime businessDay)
        {
            var totalRecordProcessed = 0;
            try
            {
                var records = TransactionService.GetPickupRecordsByDay(entityId, businessDay);
                foreach (var record in records)
                {
                    try
                    {
                        // Here entityId goes to the fetch call, not to ToSalesMain as it does for
                        // checks.
                        _salesMainService.Insert(record.ToSalesMain(), true);
                        totalRecordProcessed++;
                    }
                    catch (Exception ex)
                    {
                        MxLogger.LogError(MxLogger.LogCategory.Process,
                            "Exception occurred processing pickup record for business date:[{0:yyyy-MM-dd}]. Exception: {1}",
                            businessDay, ex.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.Process,
                    "Exception occurred processing pickup for business date:[{0:yyyy-MM-dd}]. Exception: {1}",
                    businessDay, ex.ToString());
            }
            return totalRecordProcessed;
        }

        private int ProcessLoan(int entityId, DateTime businessDay)
        {
            var totalRecordProcessed = 0;
            try
            {
                var records = TransactionService.GetLoanRecordsByDay(entityId, businessDay);
                foreach (var record in records)
                {
                    try
                    {
                        _salesMainService.Insert(record.ToSalesMain(), true);
                        totalRecordProcessed++;
                    }
                    catch (Exception ex)
                    {
                        MxLogger.LogError(MxLogger.LogCategory.Process,
                            "Exception occurred processing loan record for business date:[{0:yyyy-MM-dd}]. Exception: {1}",
                            businessDay, ex.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.Process,
                    "Exception occurred processing loan for business date:[{0:yyyy-MM-dd}]. Exception: {1}", businessDay,
                    ex.ToString());
            }
            return totalRecordProcessed;
        }

        private int ProcessNoSales(int entityId, DateTime businessDay)
        {
            var totalRecordProcessed = 0;
            try
            {
                var records = TransactionService.GetNoSalesRecordsByDay(entityId, businessDay);
                foreach (var record in records)
                {
                    try
                    {
                        _salesMainService.Insert(record.ToSalesMain(), true);
                        totalRecordProcessed++;
                    }
                    catch (Exception ex)
                    {
                        MxLogger.LogError(MxLogger.LogCategory.Process,
                            "Exception occurred processing no sales records for business date:[{0:yyyy-MM-dd}]. Exception: {1}",
                            businessDay, ex.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.Process,
                    "Exception occurred processing no sales for business date:[{0:yyyy-MM-dd}]. Exception: {1}",
                    businessDay, ex.ToString());
            }
            return totalRecordProcessed;
        }

        #endregion

        public override void SetupDatabase()
        {
            // Creates the MxTransaction table through SyncService.
            SyncService.CreateMxTransactionTable();
        }
    }
}
