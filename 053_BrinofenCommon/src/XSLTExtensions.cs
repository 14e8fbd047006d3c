/*
 * Helper methods for XSLT stylesheets, all taking and returning strings. The date and number
 * formatters return their input unchanged when it fails to parse, so a stylesheet can pass any
 * text. MxCall reads a "Type:Method" text, finds that public method by reflection and calls it
 * with one string argument.
 */
using System;
using System.Dynamic;
using System.Globalization;
using System.IO;
using System.Reflection;

namespace Brinofen.Common
{
    public class XSLTExtensions
    {
        public string ToLower(string str)
        {
            return str.ToLower();
        }

        public string ToUpper(string str)
        {
            return str.ToUpper();
        }

        public string FormatDate(string dt, string format)
        {
            DateTime result;
            // Parsing uses the current culture, so what counts as a date depends on the machine.
            if (!DateTime.TryParse(dt, out result))
                return dt;

            return result.ToString(format);
        }

        public string FormatNumber(string dt, string format)
        {
            decimal result;
            if (!decimal.TryParse(dt, out result))
                return dt;

            // TryParse with default styles acts only as a gate, and the value actually formatted
            // comes from parsing again with NumberStyles.Any. Example: "1234.5" with format "0.00"
            // gives "1234.50".
            return decimal.Parse(dt, NumberStyles.Any).ToString(format);
        }

        public string FormatFloatingPointNumber(string dt, string format)
        {
            decimal result;

            // The invariant culture makes "." the decimal separator on every machine, and
            // NumberStyles.Float allows no group separators, so "1,234.5" comes back unchanged.
            return decimal.TryParse(dt, NumberStyles.Float, CultureInfo.InvariantCulture, out result) ?
                result.ToString(format) :
                dt;
        }

        public string PadLeft(string str, int width)
        {
            return str.PadLeft(width);
        }

        public string PadRight(string str, int width)
        {
            return str.PadRight(width);
        }

        public string Trim(string str)
        {
            return str.Trim();
        }

        public string PadLeft(string str, int width, string paddingChar)
        {
            // Convert.ToChar needs a string of exactly one character and throws otherwise.
            return str.PadLeft(width, Convert.ToChar(paddingChar));
        }

        public string PadRight(string str, int width, string paddingChar)
        {
            return str.PadRight(width, Convert.ToChar(paddingChar));
        }

        public string GetUTCTime()
        {
            // Uses the current culture's default date-time format.
            return DateTime.UtcNow.ToString();
        }

        public string MxCall(string cmdText, string argument)
        {
            MethodInfo methodInfo = GetServiceMethod(cmdText);
            // The null target means only static methods can be called, and each one must take a
            // single parameter that accepts a string.
            return (string)methodInfo.Invoke(null, new object[] { argument });
        }

        public string Replace(string str, string oldValue, string newValue)
        {
            return str.Replace(oldValue, newValue);
        }

        private MethodInfo GetServiceMethod(string cmdText)
        {
            string typeName, methodName;
            MethodInfo info = null;

            try
            {
                // Example: "Some.Type:Name" gives the type "Some.Type" and the method "Name". A
                // text without a colon makes split[1] throw, and the catch below wraps that error.
                string[] split = cmdText.Split(':');
                typeName = split[0];
                methodName = split[1];

                // The type lookup ignores case and throws instead of returning null when no type
                // matches.
                Type type = Type.GetType(typeName, true, true);
                info = type.GetMethod(methodName);

                if (info == null)
                    throw new ArgumentNullException("Method does not exist");

                if (info.ReturnType != typeof(string))
                    throw new ArgumentException("Method does not return a string");
            }
            catch (Exception ex)
            {
                // Every lookup failure, including an ambiguous overload, becomes an
                // InvalidDataException that keeps the original exception as its inner exception.
                throw new InvalidDataException(
                    string.Format("Could not use {0} as an XSLT Extension method. {1}", cmdText, ex.Message), ex);
            }

            return info;
        }

    }
}
