/*
 * Fixed sub-type strings for speed-of-service records. Several values differ from their constant
 * names. KitOrderBump is "BumpTime", PaymentStart is "OrderTender", and LastOrdered and OrderDone
 * carry a "Time" suffix. Match stored records by value.
 */
namespace Brinofen.POS.Gaap.Models
{
    public class SosRecordSubTypeConst
    {
        public const string OrderStart = "OrderStart";
        public const string FirstLineItem = "FirstLineItem";
        public const string KitOrderBump = "BumpTime";
        public const string OrderRecall = "OrderRecall";
        public const string LastOrdered = "LastOrderedTime";
        public const string PaymentStart = "OrderTender";
        public const string OrderDone = "OrderDoneTime";
        public const string Received = "ReceivedTime";
        public const string Packed = "PackedTime";
        public const string Pickup = "PickupTime";
    }
}
