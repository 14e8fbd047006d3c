/*
 * Joins the string form of each item in a sequence into one string with a delimiter between items;
 * the one-argument overload uses a comma.
 */
using System.Collections;
using System.Text;

namespace Brinofen.Common.Collections
{
    public static class CollectionUtility
    {
        public static string CreateDelimitedString(IEnumerable collection)
        {
            return CreateDelimitedString(collection, ",");
        }

        public static string CreateDelimitedString(IEnumerable collection, string delimiter)
        {
            bool first = true;
            StringBuilder builder = new StringBuilder();
            foreach (object obj in collection)
            {
                // The first item gets no leading delimiter, so [1, 2, 3] with ", " gives "1, 2,
                // 3". An empty sequence gives an empty string, and a null item adds empty text.
                builder.AppendFormat("{0}{1}", (first) ? "" : delimiter, obj);
                first = false;
            }

            return builder.ToString();
        }
    }
}
