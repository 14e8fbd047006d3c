using System;
using System.Collections.Generic;
using System.Reflection;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// The Items map and property list of the Breeze records that hold plain properties (Tender,
    /// CashDrop, NoSale, PumpTest, SalesMainRecord): every public read/write property the type
    /// declares, in declaration order.
    /// </summary>
    internal static class BreezeRecord
    {
        public static PropertyInfoCollection PropertyInformation(Type type)
        {
            PropertyInfoCollection list = new PropertyInfoCollection();
            foreach (PropertyInfo property in type.GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly))
            {
                if (property.CanRead && property.CanWrite)
                {
                    list.Add(property);
                }
            }
            return list;
        }

        public static Dictionary<string, object> Items(object record, PropertyInfoCollection properties)
        {
            Dictionary<string, object> items = new Dictionary<string, object>();
            foreach (PropertyInfo property in properties)
            {
                items.Add(property.Name, property.GetValue(record, null));
            }
            return items;
        }
    }
}
