/*
 * Splits a list of ids into batches, makes one worker of type T per batch, and runs the workers on
 * the thread pool a fixed number at a time. RunAll first calls PrepareWorkers to fill the Workers
 * queue. It then dequeues up to threads workers, queues each one's DoWorkAsync with the shared
 * state object, and spins until every worker in that group reports Done before it starts the next
 * group. Finished workers collect in CompletedWorkers, which GetAllResults, GetAllErrors and
 * HasErrors read, so those only hold data after RunAll returns.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Brinofen.Common.Logging;
using Brinofen.Configuration;
using Brinofen.Configuration.WorkManager;

namespace Brinofen.Common.Threading
{
    /// <summary>
    /// Manages providing a group of workers with work, queues and executes worker threads, waiting for all to complete and storing results.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class WorkManager<T> where T : Worker
    {
        /// <summary>
        /// Chains to the other constructor first so IdsToProcess is set before its count goes to
        /// FindWorkSetting along with the configuration name.
        /// </summary>
        public WorkManager(string configName, IEnumerable<long> idsToProcess, ILogger logger)
            : this(idsToProcess, logger)
        {
            // A missing configuration section falls back to a default-constructed one.
            var myWorkManagerSection = ConfigurationHelper.GetSection<WorkManagerConfigurationSection>()
                                                             ?? new WorkManagerConfigurationSection();
            Settings = myWorkManagerSection.FindWorkSetting(configName, IdsToProcess.Count());
        }

        public WorkManager(IEnumerable<long> idsToProcess, ILogger logger)
        {
            IdsToProcess = idsToProcess;
            Logger = logger;
            CompletedWorkers = new List<Worker>();
        }

        /// <summary>
        /// Stays null until PrepareWorkers runs.
        /// </summary>
        private Queue<Worker> Workers { get; set; }
        private List<Worker> CompletedWorkers { get; set; }
        private ILogger Logger { get; set; }
        private IEnumerable<long> IdsToProcess { get; set; }
        private WorkSettingConfigurationElement Settings { get; set; }
        
        protected void PrepareWorkers()
        {
            // Settings is only assigned by the constructor that takes a configuration name.
            if (Settings == null) throw new InvalidOperationException("No settings were loaded from configuration. Use PrepareWorkers(int storeBatchSize).");
            PrepareWorkers(Settings.BatchSize);
        }

        protected void PrepareWorkers(int batchSize)
        {
            Logger.LogInformationToTrace(LogPriority.Medium, "Preparing workers to run query with {0} stores per query", new object[] { batchSize });
            Workers = new Queue<Worker>();

            var ids = IdsToProcess.ToArray();

            while (ids.Any())
            {
                Logger.LogInformationToTrace(LogPriority.Low, "Preparing... {0} ids remaining", new object[] { ids.Count() });

                // Example: ids 1 to 7 with batchSize 3 give workers for {1,2,3}, {4,5,6} and {7}.
                var currentGroup = ids.Take(batchSize).ToArray();

                // T needs a public parameterless constructor, or Activator.CreateInstance throws.
                var worker = Activator.CreateInstance<T>();
                worker.Initialize(currentGroup, Logger);

                Workers.Enqueue(worker);

                // Except also drops repeats of ids already taken, so a duplicated id goes to only
                // one worker.
                ids = ids.Except(currentGroup).ToArray();
            }
        }

        public void RunAll(Object state)
        {
            if (Settings == null) throw new InvalidOperationException("No settings were loaded from configuration. Either define WorkManagerConfigurationSection or call RunAll(int batchSize, int threads, object state).");
            RunAll(Settings.BatchSize, Settings.Threads, state);
        }
        
        public void RunAll(int batchSize, int threads, Object state)
        {
            PrepareWorkers(batchSize);

            Logger.LogInformationToTrace(
                LogPriority.Medium,
                "Running all workers in batches of {0} concurrent threads. Total Workers {1}", new object[] { threads, Workers.Count });

            DateTime start = DateTime.Now;
            while (Workers.Count > 0)
            {
                var currentGroup = new List<Worker>();

                // Example: 5 queued workers with threads 2 run as groups of 2, 2 and 1.
                for (int i = 0; i < threads; i++)
                {
                    if (Workers.Count == 0) { break; }

                    var worker = Workers.Dequeue();
                    currentGroup.Add(worker);

                    WaitCallback waitCallback = worker.DoWorkAsync;

                    ThreadPool.QueueUserWorkItem(waitCallback, state);
                }

                // Done is set in DoWorkAsync's finally block, so a worker that throws still ends
                // this wait.
                while (currentGroup.Any(x => !x.Done))
                { }

                CompletedWorkers.AddRange(currentGroup);
            }

            Logger.LogInformationToTrace(LogPriority.Medium, "Completed! Ran all workers in {0:0.00} minutes.", new object[] { (DateTime.Now - start).TotalMinutes });
        }

        public IEnumerable<object> GetAllResults()
        {
            // Yields one entry per completed worker, in queue order, holding whatever that
            // worker's DoWork assigned to Result.
            return CompletedWorkers.Select(x => x.Result);
        }

        public IEnumerable<Exception> GetAllErrors()
        {
            // Yields one entry per worker, and the entry is null for workers that raised no
            // exception.
            return CompletedWorkers.Select(x => x.Error);
        }

        public bool HasErrors()
        {
            return CompletedWorkers.Any(x => x.Error != null);
        }
    }
}
