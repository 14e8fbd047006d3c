/*
 * Holds two totals, a count as a double and an amount as a decimal, filled either through the
 * setters or from the current row of a data reader, and lists those same two properties for
 * reader-based mapping.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// The count and amount totals of a business day's checksum records.
    /// </summary>
    [Serializable]
    public class Checksum : EntityBase
    {
        public double PollCount { get; set; }
        public decimal PollAmount { get; set; }

        public Checksum()
        {
        }

        public Checksum(IDataReader reader, bool closeAfterRead)
        {
            PollCount = DataHelper.TryGetValueFromReader<double>(reader, "PollCount", 0);
            PollAmount = DataHelper.TryGetValueFromReader<decimal>(reader, "PollAmount", 0);

            // When false the reader is left open, so the caller keeps it and must close it.
            if (closeAfterRead)
                reader.Close();
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            var propertyInfoCollection = new PropertyInfoCollection();
            propertyInfoCollection.Add(typeof(Checksum).GetProperty("PollCount"));
            propertyInfoCollection.Add(typeof(Checksum).GetProperty("PollAmount"));
            return propertyInfoCollection;
        }
    }
}
