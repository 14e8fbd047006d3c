/*
 * Carries one future order's header fields plus its line list, built empty, copied from another
 * order, or read from a data reader row. The reader constructor and ReaderPropertyInformation
 * cover the same seven scalar properties. Details is filled by neither and has to be assigned
 * separately.
 */
using System;
using System.Data;

using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// An order placed at the POS for a later pickup; it travels as XML in tbExtendedPOSData.
    /// </summary>
    [Serializable]
    public class FutureOrder : EntityBase
    {
        public int EntityId { get; set; }
        public long PosTransactionId { get; set; }
        public string CustomerName { get; set; }
        public DateTime PromisedDateTime { get; set; }
        public string Status { get; set; }
        public SalesServiceType ServiceType { get; set; }
        public decimal TotalTransactionAmount { get; set; }
        public FutureOrderDetailList Details { get; set; }

        public FutureOrder()
        {
        }

        public FutureOrder(FutureOrder order)
        {
            EntityId = order.EntityId;
            PosTransactionId = order.PosTransactionId;
            CustomerName = order.CustomerName;
            PromisedDateTime = order.PromisedDateTime;
            Status = order.Status;
            ServiceType = order.ServiceType;
            TotalTransactionAmount = order.TotalTransactionAmount;
            // Checking for null first keeps the copy constructor from throwing when the source
            // order has no lines.
            Details = order.Details == null ? null : order.Details.Copy();
        }

        /// <summary>
        /// Details is not read here, so an order built from a reader has null Details until the
        /// caller assigns them.
        /// </summary>
        public FutureOrder(IDataReader reader, bool closeAfterRead)
        {
            EntityId = DataHelper.TryGetValueFromReader<int>(reader, "EntityId", 0);
            PosTransactionId = DataHelper.TryGetValueFromReader<long>(reader, "PosTransactionId", 0);
            CustomerName = DataHelper.TryGetValueFromReader<string>(reader, "CustomerName", null);
            // A missing promised time falls back to MxConstants.DATETIME_NULL rather than to
            // DateTime's default.
            PromisedDateTime = DataHelper.TryGetValueFromReader<DateTime>(reader, "PromisedDateTime", MxConstants.DATETIME_NULL);
            Status = DataHelper.TryGetValueFromReader<string>(reader, "Status", null);
            ServiceType = DataHelper.TryGetValueFromReader<SalesServiceType>(reader, "ServiceType", SalesServiceType.Unspecified);
            TotalTransactionAmount = DataHelper.TryGetValueFromReader<decimal>(reader, "TotalTransactionAmount", 0);

            if (closeAfterRead)
                reader.Close();
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            var propertyInfoCollection = new PropertyInfoCollection();
            // The names must match the property names exactly. Type.GetProperty returns null for a
            // name it cannot find, so a renamed property would add null to the collection.
            foreach (var name in new[] { "EntityId", "PosTransactionId", "CustomerName", "PromisedDateTime", "Status", "ServiceType", "TotalTransactionAmount" })
                propertyInfoCollection.Add(typeof(FutureOrder).GetProperty(name));
            return propertyInfoCollection;
        }
    }
}
