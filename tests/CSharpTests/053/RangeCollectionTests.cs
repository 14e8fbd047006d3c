/*
 * Checks how a DateTimeRangeCollection takes in a new range that overlaps existing ones.
 */
using System;
using System.Linq;
using Brinofen.Common.Utils;
using Xunit;

namespace LiveLink.Tests.BrinofenCommon
{
    public class RangeCollectionTests
    {
        /// <summary>
        /// Every range falls on one fixed day, so the expected values compare by hour alone.
        /// </summary>
        private static DateTime At(int hour)
        {
            return new DateTime(2024, 5, 6, hour, 0, 0);
        }

        [Fact]
        public void DateTimeRangeCollection_SplitsARangeAcrossTwoExistingRanges()
        {
            var ranges = new DateTimeRangeCollection(new DateTimeRange(At(8), At(10)));
            ranges.Add(new DateTimeRange(At(12), At(14)));

            // 9–13 overlaps the end of 8–10 and the start of 12–14. The collection splits at each
            // boundary and fills the gap, giving 8–9, 9–10, 10–12, 12–13 and 13–14.
            ranges.Add(new DateTimeRange(At(9), At(13)));

            Assert.Equal(new[] { "8-9", "9-10", "10-12", "12-13", "13-14" },
                ranges.Ranges.Select(r => r.Start.Hour + "-" + r.End.Hour).ToArray());
        }
    }
}
