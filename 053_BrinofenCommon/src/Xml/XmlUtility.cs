/*
 * Removes "+hh:mm" or "-hh:mm" offsets after date-time values in a string, keeping the date and
 * the time. A trailing Z, or an offset without a colon, doesn't match and is left as it is.
 */
using System.Text.RegularExpressions;

namespace Brinofen.Common.Xml
{
    public class XmlUtility
    {
        private const string TimezoneRegularExpression = @"(?<DATE>\d{4}-\d{2}-\d{2})(?<TIME>T\d{2}:\d{2}:\d{2}(?:\.\d{0,7})?)(?<SIGN>[-+])(?<HOUR>\d{2}):(?<LAST>\d{2})";

        public static string RemoveUTCOffset(string xmlString)
        {
            return Regex.Replace(xmlString, TimezoneRegularExpression, MatchDateAndTime);
        }

        private static string MatchDateAndTime(Match m)
        {
            return m.Result("${DATE}${TIME}");
        }
    }
}
