/*
 * Turns one orderpayment element into an entity and, on request, into a one-row SalesMainList. The
 * constructor reads four values, looks up the tender name in the cache's payment types, and maps
 * statetype to the enum. ToSalesMain then uses that state to choose the sign of the amount.
 * ReaderPropertyInformation lists the same four properties through reflection.
 */
using System;
using System.Xml;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    /// <summary>
    /// Payment line of an order (orderpayments/orderpayment), its tender name taken from the
    /// cache's payment types.
    /// </summary>
    [Serializable]
    public class OrderPayment : EntityBase
    {
        /// <summary>
        /// The values of statetype, as for the order's other lines.
        /// </summary>
        public enum OrderPaymentStateType
        {
            Paid = 1,
            Suspended = 2,
            Saved = 3,
            Voided = 4,
            UserDeleted = 5,
            SystemDeleted = 6,
            Refunded = 7
        }

        /// <summary>
        /// Stays empty when the cache is null or has no payment type with this id, and the row is
        /// then written with an empty tender name in both name positions.
        /// </summary>
        private string _paymentName = string.Empty;

        public OrderPayment(XmlNode node, EvralinDataCache cache)
        {
            // A missing value becomes the type's MinValue rather than zero, so an absent amount is
            // written as decimal.MinValue.
            seqnum = DataHelper.TryGetValueFromNode<int>(node, "seqnum", int.MinValue);
            paymenttypeid = DataHelper.TryGetValueFromNode<int>(node, "paymenttypeid", int.MinValue);
            statetype = DataHelper.TryGetValueFromNode<int>(node, "statetype", int.MinValue);
            amount = DataHelper.TryGetValueFromNode<decimal>(node, "amount", decimal.MinValue);

            if (cache != null)
            {
                // Matching is by the numeric id only, and the name is copied once here, so later
                // changes to the cache do not reach this payment.
                PaymentType paymentType = cache.PaymentTypes.Find(x => x.id == paymenttypeid);
                if (paymentType != null)
                    _paymentName = paymentType.name;
            }
            // An undefined state leaves PaymentStateType at 0, which the list skips.
            if (Enum.IsDefined(typeof(OrderPaymentStateType), statetype))
                PaymentStateType = (OrderPaymentStateType)statetype;
        }

        public OrderPaymentStateType PaymentStateType { get; private set; }

        public int seqnum { get; set; }

        public int paymenttypeid { get; set; }

        public int statetype { get; set; }

        public decimal amount { get; set; }

        /// <summary>
        /// One "Payment" row: the tender id and name, the amount negated for a refund.
        /// </summary>
        public SalesMainList ToSalesMain(double quantity)
        {
            SalesMainList records = new SalesMainList();
            // Only Refunded negates the amount. For example, amount 12.50 with statetype 7 is
            // written as -12.50, while Voided (4) keeps 12.50. The quantity comes from the caller,
            // and seqnum is carried into the row.
            records.Add(new SalesMain(null, "F", null, "Payment", null, 0, null, quantity, PaymentStateType == OrderPaymentStateType.Refunded ? -amount : amount,
                null, null, null, 0, paymenttypeid, _paymentName, seqnum, 0, 0, 0, string.Empty, null, _paymentName, null, null, null, null));
            return records;
        }

        /// <summary>
        /// The strings must match the property names exactly, since GetProperty looks them up by
        /// name at run time.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            PropertyInfoCollection info = new PropertyInfoCollection();
            Type type = typeof(OrderPayment);
            info.Add(type.GetProperty("seqnum"));
            info.Add(type.GetProperty("paymenttypeid"));
            info.Add(type.GetProperty("statetype"));
            info.Add(type.GetProperty("amount"));
            return info;
        }
    }
}
