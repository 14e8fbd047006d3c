/*
 * Parsing helpers: a digits-only check, and int or long parsing that falls back to 0.
 */
using System;

namespace Brinofen.Services.LiveLink
{
    public class UtilityService
    {
        public static bool IsNumericString(String strText)
        {
            System.Text.RegularExpressions.Regex nonNumericRegEx = new System.Text.RegularExpressions.Regex(@"[^0-9]");
            // Any character other than 0-9 matches, so "12a", "-5" and "1.0" all give false; an
            // empty string has no match and is rejected below.
            switch (nonNumericRegEx.IsMatch(strText))
            {
                case true:
                    return false;
                default:
                    if (strText != "")
                        return true;
                    else
                        return false;
            }
        }

        public static int GetIntID(string value)
        {
            int validation;
            // A failed parse (non-numeric text, null, or overflow such as "2147483648") returns 0,
            // so 0 cannot be told apart from a failure.
            if (int.TryParse(value, out validation))
            {
                return validation;
            }

            return 0;
        }

        public static long GetLongID(string value)
        {
            long validation;
            if (long.TryParse(value, out validation))
            {
                return validation;
            }

            return 0;
        }
    }
}
