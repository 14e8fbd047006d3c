/*
 * Imports point-of-sale records from a source read through AccessRepository, using the
 * OleDB_DB_Connect setting, into the SQL Server table that SalesMainRepository writes. Each poll
 * calls ProcessData. It works out a start date and then runs four passes in turn: sales
 * transactions, drawer loans, drawer bleeds and cashier close-outs. Each pass fetches header
 * records since that date and persists the ones not yet stored. A sales header that changed after
 * it was stored gets its latest stored version reversed and a newer version written. The
 * _firstTimeRun flag is the only state carried between polls, and it widens the look-back window
 * on the first one.
 */
using System;
using Brinofen.POS.Common;
using Brinofen.POS.Common.Base;
using Brinofen.POS.Common.Base.BusinessObjects;
using Brinofen.POS.HomeService.BusinessObjects;
using Brinofen.POS.HomeService.POSDataAccess;

namespace Brinofen.POS.HomeService
{
    public class HomeService : PosCommonBase
    {
        /// <summary>
        /// One repository is shared by every pass; it opens a fresh connection on each call, so
        /// sharing it keeps no connection open between calls.
        /// </summary>
        private readonly SalesMainRepository _sqlRepo;
        private readonly ILogger _logger;

        /// <summary>
        /// Stays true until the first ProcessData call returns, which makes GetStartDate use the
        /// longer startup look-back for that first poll only.
        /// </summary>
        private bool _firstTimeRun = true;

        /// <summary>
        /// Read once when the instance is constructed, so later changes to the setting aren't seen
        /// by this instance.
        /// </summary>
        private readonly string _oleDbDbConnect = LiveLinkConfiguration.OleDB_DB_Connect;

        public HomeService()
        {
            _sqlRepo = new SalesMainRepository(LiveLinkConfiguration.ConnectionString);
            _logger = new Logger();
        }

        public override string PosName
        {
            get { return "HomeService"; }
        }

        public override bool GatewayEnabled
        {
            get { return HomeServiceConfiguration.HomeServiceGatewayEnabled; }
        }

        public override int PollInterval
        {
            get { return HomeServiceConfiguration.HomeServicePollInterval; }
        }

        public override void SetupDatabase()
        {
            // This is normally where the component ensures that all configuration or log settings exist
            // This should only be performed once all database schema related components have been updated.
        }

        /// <summary>
        /// The flag is reset only after the whole pass returns. The inner ProcessData catches and
        /// logs failures from the four passes, so a first poll whose imports fail still ends the
        /// startup window.
        /// </summary>
        public override void ProcessData(int entityId)
        {
            ProcessData(entityId, GetStartDate());
            _firstTimeRun = false;
        }

        /// <summary>
        /// Counts whole days back from today's midnight, then clamps the result to the configured
        /// floor. With the defaults, the first call starts seven days back and later calls start
        /// two days back; a floor later than that wins instead. A floor that doesn't parse leaves
        /// DateTime.MinValue from TryParse, so no clamping happens.
        /// </summary>
        private DateTime GetStartDate()
        {
            var daysToRecover = HomeServiceConfiguration.HomeServiceDaysToRecover;
            if (_firstTimeRun)
            {
                daysToRecover = HomeServiceConfiguration.HomeServiceDaysToRecoverOnStartup;
            }

            DateTime doNotProcessBefore;
            DateTime.TryParse(HomeServiceConfiguration.HomeServiceDoNotProcessBefore, out doNotProcessBefore);

            var startDate = DateTime.Now.Date.AddDays(-1 * daysToRecover);
            startDate = startDate < doNotProcessBefore ? doNotProcessBefore : startDate;
            return startDate;
        }

        public override void PurgeOldData(int daysBeforeObsolete)
        {
            // A purger function may be performed to trim the data from and younger than a given date
        }
      
        /// <summary>
        /// The four counts are added only after all four passes return. If one pass throws, the
        /// later passes are skipped and the reported count stays 0, even where earlier passes
        /// already stored rows.
        /// </summary>
        private void ProcessData(int entityId, DateTime startDate)
        {
            var salesCount = 0;

            RaiseStatusChanged("", $"{PosName} Checking previous days for missing checks");
            try
            {
                salesCount = salesCount +
                             ProcessSalesTransactions(entityId, startDate) +
                             ProcessDrawerLoan(entityId, startDate) +
                             ProcessDrawerBleed(entityId, startDate) +
                             ProcessCashierCloseOut(entityId, startDate);
            }
            catch (Exception e)
            {
                _logger.LogError(RENVATEC.Utilities.MxLogger.LogCategory.POS, 
                    "Exception occurred when process HomeService data for business date {0:yyyy-MM-dd}. Exception: {1}",
                    new object[] { startDate, e.ToString() });
            }
            
            RaiseStatusChanged("", $"{PosName} Importing HomeService data complete [{salesCount} check(s)]");
        }

        /// <summary>
        /// Each source header is classified against what is already stored. NotPersisted inserts
        /// the source transaction, Updated supersedes the stored one, and Persisted is left alone.
        /// A failure on one header is logged and the loop moves on, so one bad record doesn't stop
        /// the rest.
        /// </summary>
        private int ProcessSalesTransactions(int entityId, DateTime startDate)
        {
            var salesCount = 0;

            var sqlAccess = new AccessRepository(new Logger(), _oleDbDbConnect, false, new SalesItemBuilder(entityId, HomeServiceConfiguration.HomeServiceTaxRatePerCent));
            foreach (var headerRecord in sqlAccess.GetSalesHeaderTransactions(startDate))
            {
                try
                {
                    var transactionStatus = GetTransactionStatus(headerRecord);

                    switch (transactionStatus)
                    {
                        // Writes a reversal of the latest stored version, then the fresh source
                        // copy stamped two versions above it; for example, stored version 1 gives
                        // a new version 3. Only the new copy counts toward salesCount.
                        case TransactionStatusEnum.Updated:
                            var loadedTransaction = _sqlRepo.LoadLatestTransaction(headerRecord);
                            var transactionVersion = loadedTransaction.GetVersionNumber();
                            _sqlRepo.PersistTransaction(new ReversedTransaction(loadedTransaction));

                            var saledTransaction = sqlAccess.GetTransactionFor(headerRecord);
                            saledTransaction.SetTransactionVersion(NextTransactionVersion(transactionVersion));

                            if (_sqlRepo.PersistTransaction(saledTransaction)) salesCount++;
                            break;

                        case TransactionStatusEnum.NotPersisted:
                            if (_sqlRepo.PersistTransaction(sqlAccess.GetTransactionFor(headerRecord))) salesCount++;
                            break;
                    }
                }
                catch (Exception e)
                {
                    _logger.LogError(RENVATEC.Utilities.MxLogger.LogCategory.POS,
                        "Exception occurred when process HomeService data for business date range :[{0:yyyy-MM-dd} to present]. Exception: {1}",
                        new object[] { startDate, e.ToString() });
                }
            }

            return salesCount;
        }

        /// <summary>
        /// Drawer loans have no update path. A header is stored only when no row with its
        /// TransactionID and PollDate exists yet, so a source record that changed after it was
        /// stored is not written again.
        /// </summary>
        private int ProcessDrawerLoan(int entityId, DateTime startDate)
        {
            var salesCount = 0;

            var sqlAccess = new AccessRepository(new Logger(), _oleDbDbConnect, false, new SalesItemBuilder(entityId, HomeServiceConfiguration.HomeServiceTaxRatePerCent));
            foreach (var headerRecord in sqlAccess.GetDrawerLoanHeaderTransactions(startDate))
            {
                try
                {
                    if (_sqlRepo.DoesCashierCloseNeedPersisting(headerRecord))
                    {
                        if (_sqlRepo.PersistTransaction(sqlAccess.GetDrawerLoanTransactionsFor(headerRecord))) salesCount++;
                    }
                }
                catch (Exception e)
                {
                    _logger.LogError(RENVATEC.Utilities.MxLogger.LogCategory.POS,
                        "Exception occurred when process HomeService Drawer Loan data for business date range :[{0:yyyy-MM-dd} to present]. Exception: {1}",
                        new object[] { startDate, e.ToString() });
                }
            }

            return salesCount;
        }

        private int ProcessDrawerBleed(int entityId, DateTime startDate)
        {
            var salesCount = 0;

            // Same insert-once rule as ProcessDrawerLoan, using the drawer bleed header and detail
            // queries.
            IAccessRepository sqlAccess = new AccessRepository(new Logger(), _oleDbDbConnect, false, new SalesItemBuilder(entityId, HomeServiceConfiguration.HomeServiceTaxRatePerCent));
            foreach (var headerRecord in sqlAccess.GetDrawerBleedHeaderTransactions(startDate))
            {
                try
                {
                    if (_sqlRepo.DoesCashierCloseNeedPersisting(headerRecord))
                    {
                        if (_sqlRepo.PersistTransaction(sqlAccess.GetDrawerBleedTransactionsFor(headerRecord))) salesCount++;
                    }
                }
                catch (Exception e)
                {
                    _logger.LogError(RENVATEC.Utilities.MxLogger.LogCategory.POS,
                        "Exception occurred when process HomeService Drawer Loan data for business date range :[{0:yyyy-MM-dd} to present]. Exception: {1}",
                        new object[] { startDate, e.ToString() });
                }
            }

            return salesCount;
        }

        private int ProcessCashierCloseOut(int entityId, DateTime startDate)
        {
            var salesCount = 0;

            // Same insert-once rule for close-out records; the count returned here is added into
            // the total shown in the completion status message.
            IAccessRepository sqlAccess = new AccessRepository(new Logger(), _oleDbDbConnect, false, new SalesItemBuilder(entityId, HomeServiceConfiguration.HomeServiceTaxRatePerCent));
            foreach (var headerRecord in sqlAccess.GetCashierCloseOutHeaderTransactions(startDate))
            {
                try
                {
                    if (_sqlRepo.DoesCashierCloseNeedPersisting(headerRecord))
                    {
                        if (_sqlRepo.PersistTransaction(sqlAccess.GetCashierCloseTransactionsFor(headerRecord))) salesCount++;
                    }
                }
                catch (Exception e)
                {
                    _logger.LogError(RENVATEC.Utilities.MxLogger.LogCategory.POS,
                        "Exception occurred when process HomeService Cashier Close data for business date range :[{0:yyyy-MM-dd} to present]. Exception: {1}",
                        new object[] { startDate, e.ToString() });
                }
            }

            return salesCount;
        }

        /// <summary>
        /// Returns two above the given version, so 0 becomes 2 and 3 becomes 5.
        /// </summary>
        private static int NextTransactionVersion(int version)
        {
            return version + 2;
        }

        /// <summary>
        /// No stored header or close row, or a stored time that doesn't parse, gives NotPersisted.
        /// Otherwise the source time must be strictly later than the stored one to count as
        /// Updated. An equal time, or a comparison involving a missing time (which is false), gives
        /// Persisted.
        /// </summary>
        private TransactionStatusEnum GetTransactionStatus(SalesItemRecord headerRecord)
        {
            var updateTime = _sqlRepo.UpdatedTime(headerRecord);
            if (!updateTime.HasValue)
            {
                return TransactionStatusEnum.NotPersisted;
            }

            if (headerRecord.LastUpdateTime > updateTime)
            {
                return TransactionStatusEnum.Updated;
            }

            return TransactionStatusEnum.Persisted;
        }
    }
}
