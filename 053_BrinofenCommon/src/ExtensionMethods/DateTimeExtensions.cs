/*
 * Static extension methods that round DateTime values to a minute step or a whole hour, format
 * them for display or as culture-independent text, add an English ordinal suffix to the day, and
 * convert them to milliseconds since 1970 or to fractional hours in quarter steps. The methods
 * share no state, so they can be called in any order.
 */
using System;

namespace Brinofen.Common.ExtensionMethods
{
    public static class DateTimeExtensions
    {
        public static DateTime RoundToMinute(this DateTime dateTime, int roundToMinute)
        {
            // Seconds are dropped, and the minute is divided by the step and rounded with
            // Math.Round's default to-even rule. For example, 10:37 with step 15 gives 37/15 =
            // 2.47, which rounds to 2, so the result is 10:30. 10:53 gives 3.53, which rounds to
            // 4, so 60 minutes carry over to 11:00. A step of 0 throws DivideByZeroException.
            var quarterPassed = (int)Math.Round((decimal)dateTime.Minute / roundToMinute) * roundToMinute;
            return dateTime.Date.AddHours(dateTime.Hour).AddMinutes(quarterPassed);
        }

        public static DateTime RoundToClosestHour(this DateTime dateTime, Rounding roundDirection)
        {
            var roundedDateTime = dateTime;
            switch (roundDirection)
            {
                case Rounding.Forward:
                    
                    // Only the minute is checked, so 10:00:45 stays at 10:00. At hour 23, the
                    // 24-hour TimeSpan carries over to midnight of the next day.
                    if (dateTime.Minute > 0)
                        roundedDateTime = dateTime.Date.Add(new TimeSpan(dateTime.Hour + 1, 0, 0));
                    else
                        roundedDateTime = dateTime.Date.Add(new TimeSpan(dateTime.Hour, 0, 0));
                    break;
                case Rounding.Back:
                    roundedDateTime = dateTime.Date.Add(new TimeSpan(dateTime.Hour, 0, 0));
                    break;
            }

            return roundedDateTime;
        }

        public static string GetCustomHourSuffix(this DateTime dateTime, string am, string pm)
        {
            // The "tt" designator comes from the current culture, so any culture whose AM text is
            // not "am" always gets the pm argument.
            return (dateTime.ToString("tt").ToLower() == "am" ? am : pm);
        }

        public static string FormatToGeneralFormat(this DateTime? dateTime)
        {
            if (dateTime.HasValue)
                return string.Format("{0:g}", dateTime.Value);
            else
                return string.Empty;
        }

        public static string FormatToGeneralFormatInvariant(this DateTime? dateTime)
        {
            if (dateTime.HasValue)
                return dateTime.Value.ToString("yyyy-MM-dd HH:mm:ss",System.Globalization.CultureInfo.InvariantCulture);
            else
                return string.Empty;
        }

        public static string GetDateSuffix(this DateTime q)
        {
            var day = q.Day;

            // Because a day is at most 31, this catches only 11, 12 and 13, so 12 becomes "12th"
            // while 21 becomes "21st" and 22 becomes "22nd".
            if (day % 100 >= 11 && day % 100 <= 13)
                return day + "th";

            switch (day % 10)
            {
                case 1: return day + "st";
                case 2: return day + "nd";
                case 3: return day + "rd";
            }
            return day + "th";
        }

        public static long ToJSDateTime(this DateTime dateTime)
        {

            DateTime beginTime = new DateTime(1970, 1, 1);
            // Ticks are 100 ns, so dividing by 10,000 gives milliseconds. DateTime.Kind is
            // ignored, so a local time is not shifted to UTC first.
            return (dateTime.Ticks - beginTime.Ticks) / (1000 * 10);
        }

        public static double ToDayInterval(this DateTime dateTime)
        {
            // The integer division keeps only whole quarters, so 10:44 gives 10 + 2 × 0.25 = 10.5.
            return dateTime.Hour + ((dateTime.Minute / 15) * 0.25);
        }

        public static string ToRoundTripFormat(this DateTime dateTime)
        {
            // The "o" format keeps full tick precision, and its offset part depends on Kind: "Z"
            // for UTC, a local offset for Local, and none for Unspecified.
            return dateTime.ToString("o");
        }

        public enum Rounding
        {
            Forward,
            Back
        }
    }
}
