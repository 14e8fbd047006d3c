/*
 * Checks the hour-to-time conversions under a culture that writes decimals with a comma, including
 * negative input, and checks that quarter-hour rounding keeps the sign.
 */
using System;
using System.Globalization;
using System.Threading;
using Brinofen.Common.ExtensionMethods;
using Xunit;

namespace LiveLink.Tests.BrinofenCommon
{
    public class DoubleExtensionsTests
    {
        [Fact]
        public void Hours_ConvertUnderACommaCulture_AndKeepTheirSign()
        {
            // The thread culture is switched to de-DE and restored in finally, so the rest of the
            // run keeps its own culture.
            var culture = Thread.CurrentThread.CurrentCulture;
            try
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                Assert.Equal(new TimeSpan(1, 30, 0), 1.5.ToTimeSpan());
                // -1.5 hours is minus one hour thirty, not -1 h plus 30 min. -0.5 gives -30
                // minutes, the case where the whole-hour part is zero.
                Assert.Equal(new TimeSpan(-1, -30, 0), (-1.5).ToTimeSpan());
                Assert.Equal(TimeSpan.FromMinutes(-30), (-0.5).ToTimeSpan());
                Assert.Equal("1:30", 1.5.FormatToTimeString());
                // The decimal overload gives the same h:mm form: 1.25 hours is 1:15.
                Assert.Equal("1:15", 1.25m.FormatToTimeString());
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void RoundToQuarterHour_KeepsTheSignOfNegativeHours()
        {
            Assert.Equal(-0.5, (-0.5).RoundToQuarterHour());
            // -1.3 goes to -1.25, the nearest quarter, and keeps its sign.
            Assert.Equal(-1.25, (-1.3).RoundToQuarterHour());
        }
    }
}
