/*
 * Static facade over LiveSyncData for listing, flagging, inserting and age-purging live sync rows,
 * with SyncStatus values stored as bytes.
 */
using System;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Data.LiveLink;

namespace Brinofen.Services.LiveLink
{
    public static class LiveSyncService
    {
        public enum SyncStatus : byte
        {
            Unsynced = 0,

            Synced = 1,

            /// <summary>
            /// Alias of Synced, so both names write the value 1.
            /// </summary>
            Success = Synced,

            Error = 2
        }

        public static LiveSyncList ListUnsynced()
        {
            return LiveSyncData.SelectUnsynced();
        }

        public static Boolean UpdateSynced(Int32 liveSyncID, SyncStatus synced)
        {
            if (LiveSyncData.UpdateSynced(liveSyncID, (byte)synced) <= 0)
                return false;

            return true;
        }

        public static void PurgeOld(Int32 daysBeforeObsolete)
        {
            // The cutoff is now minus the given days: 30 gives the moment 30 days ago, and 0 gives
            // the current time.
            LiveSyncData.PurgeOld(DateTime.Now.AddDays(-daysBeforeObsolete));
        }

        public static Boolean Insert(LiveSync syncData)
        {
            if (LiveSyncData.Insert(syncData.EntityID, syncData.Type, syncData.HeaderID) <= 0)
                return false;

            return true;
        }
    }
}
