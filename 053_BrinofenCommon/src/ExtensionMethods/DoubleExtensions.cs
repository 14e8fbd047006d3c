/*
 * Converts hour amounts held as double or decimal into display strings, TimeSpan values and
 * rounded numbers. Each time conversion formats the value to two decimals with invariant culture,
 * splits it on '.', and treats the two digits after the point as hundredths of an hour.
 */
using System;
using System.Globalization;

namespace Brinofen.Common.ExtensionMethods
{
    public static class DoubleExtensions
    {
        public static string FormatToFractionalHours(this double value)
        {
            return string.Format("{0:0.00}", value);
        }


        public static string FormatToTimeString(this double currentValue)
        {
            // The decimal part is read as hundredths of an hour: 1.50 gives "1:30", 1.25 gives
            // "1:15". Invariant culture keeps '.' as the separator that the split relies on.
            var timeSplitted = currentValue.ToString("0.00", CultureInfo.InvariantCulture).Split('.');

            // The minutes are truncated, not rounded, so 1.33 gives 33/100 × 60 = 19.8, which
            // becomes "1:19". A negative value keeps its sign only on the hour part: -1.5 gives
            // "-1:30".
            var modifiedMinutes = (int)(Convert.ToDouble(timeSplitted[1]) / 100 * 60);

            return timeSplitted[0] + ":" + modifiedMinutes.ToString("00");
        }

        public static string FormatToTimeString(this decimal currentValue)
        {
            var timeSplitted = currentValue.ToString("0.00", CultureInfo.InvariantCulture).Split('.');

            var modifiedMinutes = (int)(Convert.ToDouble(timeSplitted[1]) / 100 * 60);

            return timeSplitted[0] + ":" + modifiedMinutes.ToString("00");
        }

        public static TimeSpan ToTimeSpan(this double currentValue)
        {
            var timeSplitted = currentValue.ToString("0.00", CultureInfo.InvariantCulture).Split('.');

            var modifiedMinutes = (int)(Convert.ToDouble(timeSplitted[1]) / 100 * 60);

            // The minutes are negated so that both parts point the same way, so -1.5 gives -1 h
            // -30 min. Hours outside the Int16 range throw OverflowException in Convert.ToInt16.
            if (currentValue < 0) modifiedMinutes = -modifiedMinutes;

            var result = new TimeSpan(Convert.ToInt16(timeSplitted[0]), modifiedMinutes,0);

            return result;
        }

        public static decimal RoundToDecimal(this double currentValue)
        {
            // Decimal Math.Round uses to-even rounding by default, so a midpoint such as 2.125
            // becomes 2.12.
            return Math.Round(Convert.ToDecimal(currentValue),2);
        }

        public static double RoundToQuarterHour(this double hours)
        {
            var hoursMinutes = hours.ToString("0.00", CultureInfo.InvariantCulture).Split('.');

            var minutes = Convert.ToDouble(hoursMinutes[1]);

            minutes *= 0.6;

            // The minutes move to the nearer multiple of 15, and a tie goes up. For 1.40: 24 min,
            // and 24 % 15 = 9 is not less than 6, so 6 is added to make 30, giving 1.5. For 1.10:
            // 6 min, and 6 < 9, so 6 is taken away, giving 1.0. For 1.90: 54 min becomes 60,
            // giving 2.0.
            minutes += minutes % 15 < 15 - minutes % 15 ? (-minutes % 15) : (15 - minutes % 15);

            minutes /= 60;

            var hour = Convert.ToDouble(hoursMinutes[0]);

            // For negative input, the hour part is already negative, so the quarter is subtracted:
            // -1.40 gives -1 - 0.5 = -1.5.
            return hours < 0 ? hour - minutes : hour + minutes;
        }
    }
}
