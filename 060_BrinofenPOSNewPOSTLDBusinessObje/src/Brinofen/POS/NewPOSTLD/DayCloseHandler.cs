/*
 * Gathers the day-close sales rows for one entity and business day and decides how they are
 * stored. Initalize resets the state. SaveDayClose is called for each register; in
 * single-day-close mode it keeps only the batch with the latest poll date and counts the calls.
 * ProcessSingleDayClose then inserts that batch as ready if the count equals RegisterCount, or as
 * pending if not. ProcessPendingDayClose later turns pending rows into ready ones once their
 * configured wait has passed.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.NewPOSTLD;
using Brinofen.Services.LiveLink;
using System;
using System.Collections.Generic;
using System.Linq;
using RENVATEC.Utilities;

namespace Brinofen.POS.NewPOSTLD
{
    public class DayCloseHandler
    {
        /// <summary>
        /// These are the sync status values stored on sales rows. Status 99 marks a combined day
        /// close that is held back.
        /// </summary>
        const int readySyncStatus = 0;
        const int syncedSyncStatus = 1;
        const int pendingSyncStatus = 99;

        int _entityId;
        DateTime _businessDay;
        int _dayCloseCount;
        List<Sales> _dayCloseSalesMain;

        public int RegisterCount { get; set; }

        public DayCloseHandler()
        {
        }

        /// <summary>
        /// Call this before SaveDayClose, because this is the only place _dayCloseSalesMain is
        /// created. RegisterCount is reset to 0 here, so set it after this call.
        /// </summary>
        public void Initalize(int entityId, DateTime businessDay)
        {
            RegisterCount = 0;
            _entityId = entityId;
            _businessDay = businessDay;
            _dayCloseCount = 0;

            if (_dayCloseSalesMain == null)
                _dayCloseSalesMain = new List<Sales>();
            else
                _dayCloseSalesMain.Clear();
        }

        public void SaveDayClose(List<Sales> dayClose, List<Sales> registerDayClose)
        {
            if (NewPOSTLDConfiguration.NewPOSTLDProcessSingleDayClose)
            {
                // In single mode each register's rows are stored at once, but the combined day
                // close waits for ProcessSingleDayClose.
                AddDayClose(dayClose);
                SalesMainService.Insert(registerDayClose, true, true, true, true);
            }
            else
            {
                SalesMainService.Insert(dayClose, true, true, true, true);
            }
        }

        private void AddDayClose(List<Sales> dayClose)
        {
            if (_dayCloseSalesMain.Any())
            {
                // Need to discern which DayClose should go in, use the latest Poll Date.
                var existingPollDate = _dayCloseSalesMain.OrderByDescending(x => x.PollDate).First().PollDate;
                var newPollDate = dayClose.OrderByDescending(x => x.PollDate).First().PollDate;

                // A new batch replaces the held one only if its poll date is strictly later. For
                // example, a held batch at 10:00 is replaced by one at 10:05, but not by another
                // at 10:00. A poll date that cannot be parsed throws here.
                if (DateTime.Parse(existingPollDate) < DateTime.Parse(newPollDate))
                {
                    _dayCloseSalesMain.Clear();
                    _dayCloseSalesMain.AddRange(dayClose);
                }
            }
            else
            {
                _dayCloseSalesMain.AddRange(dayClose);
            }

            // The count goes up even when the batch is discarded, so it counts calls, not kept
            // batches.
            _dayCloseCount++;
        }

        private bool AreAllRegistersDayClosed()
        {
            // The counts must match exactly. With 3 registers and 3 calls this is true; with 4
            // calls it is false, so the batch is stored as pending.
            return RegisterCount == _dayCloseCount;
        }

        public void ProcessSingleDayClose()
        {
            if (NewPOSTLDConfiguration.NewPOSTLDProcessSingleDayClose && _dayCloseSalesMain.Any())
            {
                var currentDayClose = SalesMainService.GetDayCloseByBusinessDay(_entityId, _businessDay);

                // If in the same transaction day we receive a previous day close with Day Close Receipt ... 
                // Delete the previous day close received.

                if (currentDayClose.Any(x => x.Synced == pendingSyncStatus))
                {
                    // Pending rows from an earlier day close are deleted so that the current batch
                    // takes their place.
                    foreach (var currentSales in currentDayClose.Where(x => x.Synced == pendingSyncStatus))
                    {
                        SalesMainService.DeleteTransactionRecords(currentSales.EntityID, currentSales.BusinessDay, currentSales.RegisterID, currentSales.TransactionID, currentSales.TransactionVersion);
                    }
                }

                // Only process the day close if a day close has not been processed.

                if (!(currentDayClose.Any(x => x.Synced == readySyncStatus || x.Synced == syncedSyncStatus)))
                {
                    if (AreAllRegistersDayClosed())
                    {
                        SalesMainService.Insert(_dayCloseSalesMain, true, true, true, true);
                    }
                    else
                    {
                        _dayCloseSalesMain.ForEach(x => x.Synced = pendingSyncStatus);
                        SalesMainService.Insert(_dayCloseSalesMain, true, true, false, true);
                    }
                }
                else
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.NewPOSTLD, "Day Close was already processed for EntityID:[{0}]. BusinessDay: {1} PollDate: {2} ", _entityId, _businessDay, _dayCloseSalesMain[0].PollDate);
                }
            }
        }

        /// <summary>
        /// Works only from stored rows and does not use any handler state.
        /// </summary>
        public static void ProcessPendingDayClose(int entityId)
        {
            foreach (var dayClose in SalesMainService.GetDayCloseBySynced(entityId, pendingSyncStatus))
            {
                var pollDate = DateTime.MinValue;

                if (DateTime.TryParse(dayClose.PollDate, out pollDate))
                {
                    // For example, with a 30-minute wait, a row polled at 10:00 becomes ready
                    // after 10:30. Rows whose poll date cannot be parsed are skipped and stay
                    // pending.
                    if (pollDate.AddMinutes(NewPOSTLDConfiguration.NewPOSTLDSingleDayCloseWaitMinutes) < DateTime.Now)
                    {
                        SalesMainService.SetTransactionsSyncedStatus(dayClose.EntityID, dayClose.BusinessDay, dayClose.PollDate, dayClose.TransactionID, dayClose.TransactionVersion, pendingSyncStatus, readySyncStatus);
                        MxLogger.LogInformation(MxLogger.LogCategory.NewPOSTLD, "Day Close was updated from pending to ready. EntityID:{0}, BusinessDay:{1}, PollDate: {2}, TransactionID: {3} ", dayClose.EntityID, dayClose.BusinessDay, dayClose.PollDate, dayClose.TransactionID);
                    }
                }
            }
        }
    }
}
