/*
 * Extension methods that read text, decimal and boolean values from XML elements or attributes
 * selected by XPath. A missing element throws ApplicationException unless noChildAsEmpty is set,
 * while a missing attribute yields null. The typed attribute readers then turn that null into 0 or
 * false.
 */
using System;
using System.Globalization;
using System.Xml.XPath;

namespace Brinofen.POS.NewPOSTLD
{
    public static class XPathNavigatorExtensions
    {
        public static string GetValue(this XPathNavigator nav, string path, bool noChildAsEmpty = false)
        {
            // Only the first node matching the path is used.
            XPathNavigator sub = nav.SelectSingleNode(path);
            if (sub == null)
            {
                if (noChildAsEmpty) 
                    return string.Empty;

                // The message names the parent node, which helps locate the gap in the source XML.
                throw new ApplicationException(string.Format("Failed to find sub element '{0}' in '{1}'",path,nav.Name));
            }
            return sub.Value;
        }

        public static decimal GetDecimalValue(this XPathNavigator nav, string path)
        {
            // Uses the invariant culture, so "1.5" parses the same on every machine; missing
            // nodes throw.
            return Convert.ToDecimal(nav.GetValue(path), CultureInfo.InvariantCulture);
        }

        public static string GetAttr(this XPathNavigator nav, string name)
        {
            XPathNavigator sub = nav.SelectSingleNode(string.Format("@{0}", name));
            if (sub != null)
                return sub.Value;

            return null;  // no value returned
        }

        public static decimal GetDecimalAttr(this XPathNavigator nav, string name)
        {
            return Convert.ToDecimal(nav.GetAttr(name), CultureInfo.InvariantCulture);
        }

        public static bool GetBoolAttr(this XPathNavigator nav, string name)
        {
            // Only "True" or "False" (any case) convert. Text such as "1" throws FormatException.
            return Convert.ToBoolean(nav.GetAttr(name));
        }

        public static bool GetBoolValue(this XPathNavigator nav, string name)
        {
            return Convert.ToBoolean(nav.GetValue(name));
        }
    }
}
