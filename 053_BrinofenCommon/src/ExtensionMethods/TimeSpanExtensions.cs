/*
 * Formats a TimeSpan as total hours and minutes and sums a sequence of TimeSpans.
 */
using System;

namespace Brinofen.Common.ExtensionMethods
{
    public static class TimeSpanExtensions
    {
        public static string ToHourMinuteString(this TimeSpan timeSpan)
        {
            var timeSpanStr = "";
            if (timeSpan < new TimeSpan(0, 0, 0))
            {
                timeSpan = timeSpan.Duration();
                timeSpanStr = "-";
            }
            // Days fold into the hour count: minus one day, two hours and five minutes becomes
            // "-26:05".
            return timeSpanStr + ((timeSpan.Days * 24) + timeSpan.Hours) + ":" + timeSpan.Minutes.ToString("00");
        }

        public static TimeSpan Sum(this System.Collections.Generic.IEnumerable<TimeSpan> source)
        {
            // A null sequence sums to zero rather than throwing.
            if (source == null)
                return TimeSpan.Zero;
            var total = new TimeSpan();
            foreach (var timeSpan in source)
            {
                total += timeSpan;
            }
            return total;
        }
    }
}
