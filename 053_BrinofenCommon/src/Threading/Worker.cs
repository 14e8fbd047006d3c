/*
 * Base class for a unit of work over a batch of ids. Initialize must run before DoWorkAsync,
 * because DoWorkAsync needs Ids and Logger. DoWorkAsync logs the ids, calls the subclass's DoWork,
 * and stores any exception in Error instead of rethrowing it. It then records ProcessingTime and
 * sets Done.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brinofen.Common.Logging;

namespace Brinofen.Common.Threading
{
    public abstract class Worker
    {
        public abstract void DoWork(Object state);

        public void Initialize(IEnumerable<long> ids, ILogger logger)
        {
            Logger = logger;
            Ids = ids;
        }

        /// <summary>
        /// Its signature matches WaitCallback, so it can be queued on the thread pool.
        /// </summary>
        internal void DoWorkAsync(Object state)
        {
            DateTime start = DateTime.Now;
            // Example: ids 4, 5 and 6 are logged as "4,5,6".
            string idList = string.Join(",", Ids.Select(x => x.ToString()).ToArray());

            Logger.LogInformationToTrace(LogPriority.Medium, "Brinofen.Common.Threading.Worker - Work queued for ids: {0}", new object[] { idList });
            try
            {
                DoWork(state);
            }
            catch (Exception ex)
            {
                Logger.LogError(LogCategory.General, "Brinofen.Common.Threading.Worker - Error performing work: {0}", new object[] { ex.Message });
                // The exception is kept here and not rethrown, so the thread-pool thread doesn't
                // fail.
                Error = ex;
            }
            finally
            {
                ProcessingTime = (DateTime.Now - start).TotalMilliseconds;
                Logger.LogInformationToTrace(LogPriority.Medium, "Brinofen.Common.Threading.Worker - Completed work on ids : {0}, duration : {1}ms", new object[] { idList, ProcessingTime });
                // Set last, after the timing and the log, because a waiting caller treats it as
                // the end of all work.
                Done = true;
            }
        }

        public double ProcessingTime { get; set; }
        public Exception Error { get; set; }
        public object Result { get; set; }
        public IEnumerable<long> Ids { get; set; }
        internal bool Done { get; set; }
        private ILogger Logger { get; set; }
    }
}
