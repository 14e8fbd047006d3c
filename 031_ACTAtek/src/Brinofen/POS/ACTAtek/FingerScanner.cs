/*
 * Runs the ACTAtek time-clock import as a polling POS connector. Each ProcessData call picks a
 * start date, asks the IPosDataSource for every record from then until now, and stores those the
 * repository does not already hold. The first call looks back DaysToRecoverOnStartup days and
 * later calls look back DaysToRecover days, both clamped to DoNotProcessBefore. Because these
 * windows overlap, IsNotPersisted keeps records from being written twice. An error on a single
 * record is logged and skipped, while an error fetching records is logged and the run reports zero
 * checks.
 */
using System;
using System.Collections.Generic;
using Brinofen.POS.Common.Base;
using Brinofen.POS.Common.Base.BusinessObjects;

namespace Brinofen.POS.ACTAtek
{
    public class FingerScanner : Common.PosCommonBase
    {
        private readonly ISalesMainRepository _salesMainRepository;
        private readonly ILogger _logger;
        private readonly IPosDataSource _dataSource;
        private readonly CommonConfig _config;
        /// <summary>
        /// True until the first public ProcessData call returns, and GetStartDate uses it to choose
        /// the longer startup look-back.
        /// </summary>
        private bool _firstTimeRun = true;

        /// <summary>
        /// Builds the real repository, logger and ActAtekDataSource from static configuration. The
        /// four-argument constructor lets tests or callers supply these directly.
        /// </summary>
        public FingerScanner()
            : this(new SalesMainRepository(Common.LiveLinkConfiguration.ConnectionString), new Logger(),
                new ActAtekDataSource(FingerScannerConfiguration.ACTAtekFingerScannerIPAddress, FingerScannerConfiguration.ACTAtekFingerScannerUserName, FingerScannerConfiguration.ACTAtekFingerScannerPassword),
                new CommonConfig
                {
                    GatewayEnabled = FingerScannerConfiguration.ACTAtekFingerScannerGatewayEnabled,
                    PollInterval = FingerScannerConfiguration.ACTAtekFingerScannerPollInterval,
                    DaysToRecover = FingerScannerConfiguration.ACTAtekFingerScannerDaysToRecover,
                    DaysToRecoverOnStartup = FingerScannerConfiguration.ACTAtekFingerScannerDaysToRecoverOnStartup,
                    DoNotProcessBefore = FingerScannerConfiguration.ACTAtekFingerScannerDoNotProcessBefore
                })
        {
        }

        public FingerScanner(ISalesMainRepository salesMainRepository, ILogger logger, IPosDataSource dataSource,
            CommonConfig config)
        {
            _salesMainRepository = salesMainRepository;
            _logger = logger;
            _dataSource = dataSource;
            _config = config;
        }

        public override string PosName => "ACTAtek FingerScanner";
        public override bool GatewayEnabled => _config.GatewayEnabled;
        public override int PollInterval => _config.PollInterval;
        public override void SetupDatabase() { }
        public override void ProcessData(int entityId)
        {
            ProcessData(entityId, GetStartDate());
            // Cleared even when the run logged an error, so a failed first run is not retried with
            // the startup window.
            _firstTimeRun = false;
        }

        private void ProcessData(int entityId, DateTime startDate)
        {
            int updatedTransactionCount = 0;

            RaiseStatusChanged("", $"{PosName} Checking previous days for missing checks");
            try
            {
                // If fetching throws, the catch leaves the count at 0, and the completion status
                // then reports 0.
                updatedTransactionCount = ProcessTimeClock(entityId, startDate);
            }
            catch (Exception ex)
            {
                _logger.LogError(RENVATEC.Utilities.MxLogger.LogCategory.FingerScanner, "Exception occurred when processing ACTAtecFingerScanner data for business date {0:yyyy-MM-dd}. Exception: {1}", startDate, ex.ToString());
            }
            RaiseStatusChanged("", $"{PosName} Importing ACTAtecFingerScanner data complete [" + updatedTransactionCount + " check(s)]");
        }

        private int ProcessTimeClock(int entityId, DateTime startDate)
        {
            int rowsAffected = 0;

            foreach (var record in _dataSource.GetTransactions(startDate, entityId))
            {
                try
                {
                    var salesTransaction = SalesItemToTransaction(record);
                    // Each record is looked up by LoadTransaction before persisting, so records
                    // seen again in an overlapping window are skipped. rowsAffected counts only
                    // newly written ones.
                    if (IsNotPersisted(record))
                    {
                        _salesMainRepository.PersistTransaction(salesTransaction);
                        rowsAffected++;
                    }
                }
                catch (Exception e)
                {
                    // Logged per record and the loop continues, so one bad record does not stop
                    // the others.
                    _logger.LogError(RENVATEC.Utilities.MxLogger.LogCategory.FingerScanner, "Exception occurred when process ACTAtecFingerScanner data for business date range :[{0:yyyy-MM-dd} to present]. Exception: {1}", startDate, e.ToString());
                }
            }

            return rowsAffected;
        }

        private bool IsNotPersisted(SalesItemRecord record)
        {
            var transaction = _salesMainRepository.LoadTransaction(record);
            return !transaction.HasRecords();
        }

        private static SalesTransaction SalesItemToTransaction(SalesItemRecord record)
        {
            return new SalesTransaction(new List<SalesItemRecord> { record });
        }

        private DateTime GetStartDate()
        {
            var daysToRecover = _config.DaysToRecover;
            if (_firstTimeRun)
            {
                daysToRecover = _config.DaysToRecoverOnStartup;
            }

            // If the setting does not parse, TryParse leaves doNotProcessBefore at
            // DateTime.MinValue, and the clamp below never applies.
            DateTime.TryParse(_config.DoNotProcessBefore, out DateTime doNotProcessBefore);
            DateTime startDate;
            // Counts back from local midnight today. For example, DaysToRecover of 2 gives
            // midnight two days ago, and the later of that and doNotProcessBefore is used.
            startDate = DateTime.Now.Date.AddDays(-1 * daysToRecover);
            startDate = startDate < doNotProcessBefore ? doNotProcessBefore : startDate;
            return startDate;
        }

        public override void PurgeOldData(int daysBeforeObsolete)
        {
        }
    }
}
