/*
 * Holds one order line's text, quantity, item code and price. A line can be built empty, copied
 * field by field from another line, or read from a data reader row whose columns bear the property
 * names.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// One line of a FutureOrder.
    /// </summary>
    [Serializable]
    public class FutureOrderDetail : EntityBase
    {
        public string Description { get; set; }
        public double Quantity { get; set; }
        public string SalesItemCode { get; set; }
        public decimal TotalPrice { get; set; }

        public FutureOrderDetail()
        {
        }

        /// <summary>
        /// All four properties are value types or immutable strings, so the copy shares nothing
        /// changeable with the source.
        /// </summary>
        public FutureOrderDetail(FutureOrderDetail detail)
        {
            Description = detail.Description;
            Quantity = detail.Quantity;
            SalesItemCode = detail.SalesItemCode;
            TotalPrice = detail.TotalPrice;
        }

        public FutureOrderDetail(IDataReader reader, bool closeAfterRead)
        {
            Description = DataHelper.TryGetValueFromReader<string>(reader, "Description", null);
            Quantity = DataHelper.TryGetValueFromReader<double>(reader, "Quantity", 0);
            SalesItemCode = DataHelper.TryGetValueFromReader<string>(reader, "SalesItemCode", null);
            TotalPrice = DataHelper.TryGetValueFromReader<decimal>(reader, "TotalPrice", 0);

            // When false the reader stays open and positioned, and the caller must close it.
            if (closeAfterRead)
                reader.Close();
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            var propertyInfoCollection = new PropertyInfoCollection();
            // Keep this list in step with the reader constructor, because GetProperty gives null
            // for a misspelt or renamed name.
            foreach (var name in new[] { "Description", "Quantity", "SalesItemCode", "TotalPrice" })
                propertyInfoCollection.Add(typeof(FutureOrderDetail).GetProperty(name));
            return propertyInfoCollection;
        }
    }
}
