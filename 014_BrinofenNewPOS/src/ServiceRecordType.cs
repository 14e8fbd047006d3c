/*
 * Names the service measurements as fixed strings: eight carry a DT prefix and the rest have no
 * prefix, such as TransactionCount, TotalTime and ParkedQty. Each getter returns its own property
 * name unchanged.
 */
namespace Brinofen.NewPOS
{
    internal class ServiceRecordType
    {
        public static string DTTransactionCount
        {
            get { return "DTTransactionCount"; }
        }

        /// <summary>
        /// Returns "TransactionCount", while RecordSubType.TransactionCount returns "Covers", so
        /// the two properties are not interchangeable.
        /// </summary>
        public static string TransactionCount
        {
            get { return "TransactionCount"; }
        }

        public static string DTLineTime
        {
            get { return "DTLineTime"; }
        }

        public static string DTOrderTime
        {
            get { return "DTOrderTime"; }
        }

        public static string DTParkTime
        {
            get { return "DTParkTime"; }
        }

        public static string DTWindow1Time
        {
            get { return "DTWindow1Time"; }
        }

        public static string DTWindow2Time
        {
            get { return "DTWindow2Time"; }
        }

        /// <summary>
        /// The value is "DTParkedCarsQty", which is not ParkedQty with a DT prefix added, so names
        /// here can't be built by prefixing.
        /// </summary>
        public static string DTParkedCarsQty
        {
            get { return "DTParkedCarsQty"; }
        }

        public static string DTTotalTime
        {
            get { return "DTTotalTime"; }
        }

        public static string OrderTakingTime
        {
            get { return "OrderTakingTime"; }
        }

        public static string OTCTime
        {
            get { return "OTCTime"; }
        }

        public static string CashierTime
        {
            get { return "CashierTime"; }
        }

        public static string StoreTime
        {
            get { return "StoreTime"; }
        }

        public static string ParkedQty
        {
            get { return "ParkedQty"; }
        }

        public static string TotalTime
        {
            get { return "TotalTime"; }
        }
    }
}
