/*
 * Remembers the first non-empty clerk name seen for each clerk id and business day, so that later
 * records for that pair get the same name. The cache is seeded from an initial list. Each lookup
 * first drops entries more than two whole days older than the day being looked up. A cashier close
 * still returns the cached name, but it then removes that pair, so the next event caches a fresh
 * name.
 */
using System.Collections.Generic;
using System.Linq;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.IXVIRO
{
    public class ClerkInfoCache
    {
        private readonly ClerkInfoList _initialList;
        private readonly List<ClerkInfo> _clerkList = new List<ClerkInfo>();

        public ClerkInfoCache(ClerkInfoList initialList)
        {
            _initialList = initialList;
        }

        public void RegenerateCache()
        {
            // Each item takes the same path as live events. In list order, the first name for each
            // pair wins, and close items are dropped again at once.
            if (_initialList != null)
                _initialList.ToList().ForEach(x => GetCachedClerkNameOrAddNew(x.ClerkId, x.BusinessDay, x.IsCashierClose, x.ClerkName));
        }

        public string GetCachedClerkNameOrAddNew(int clerkId, System.DateTime businessDay, bool isCashierClose, string name)
        {
            var result = GetCachedClerkNameOrAddNew(clerkId, businessDay, name);
            if (isCashierClose)
                InvalidateCache(clerkId, businessDay);
            return result;
        }

        private string GetCachedClerkNameOrAddNew(int clerkId, System.DateTime businessDay, string name)
        {
            ClerkInfo clerkInfo = FindClerkInfo(clerkId, businessDay);

            if (clerkInfo != null)
                return clerkInfo.Name;

            if (!string.IsNullOrEmpty(name))
                AddToCache(new ClerkInfo { Name = name, BusinessDay = businessDay, ClerkId = clerkId});
            return name;
        }

        private ClerkInfo FindClerkInfo(int clerkId, System.DateTime businessDay)
        {
            RemoveOldRecords(businessDay);

            return _clerkList.FirstOrDefault(x => x.ClerkId == clerkId && x.BusinessDay == businessDay);
        }

        private void RemoveOldRecords(System.DateTime businessDay)
        {
            // Days truncates. With lookup day 10, a record for day 7 (3 days) is removed and day 8
            // (2 days) stays. Later days give negative values and also stay.
            _clerkList.RemoveAll(x => businessDay.Subtract(x.BusinessDay).Days > 2);
        }

        private void InvalidateCache(int clerkId, System.DateTime businessDay)
        {
            var cachedRecord = FindClerkInfo(clerkId, businessDay);
            if (cachedRecord != null)
                _clerkList.Remove(cachedRecord);
        }

        private void AddToCache(ClerkInfo clerkInfo)
        {
            _clerkList.Add(clerkInfo);
        }
    }
}
