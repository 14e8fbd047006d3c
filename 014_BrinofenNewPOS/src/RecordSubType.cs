/*
 * Holds the fixed subtype strings for records, covering discount, promo, waste, tax, transaction
 * count, crew hours, cashier close and day close; every getter except TransactionCount returns its
 * own property name.
 */
namespace Brinofen.NewPOS
{
    internal class RecordSubType
    {
        public static string Discount
        {
            get { return "Discount"; }
        }

        public static string Promo
        {
            get { return "Promo"; }
        }

        public static string Waste
        {
            get { return "Waste"; }
        }

        public static string Tax
        {
            get { return "Tax"; }
        }

        /// <summary>
        /// Returns "Covers", not "TransactionCount", so code must compare against this property
        /// rather than against its name.
        /// </summary>
        public static string TransactionCount
        {
            get { return "Covers"; }
        }

        public static string CrewHours
        {
            get { return "CrewHours"; }
        }

        public static string CashierClose
        {
            get { return "CashierClose"; }
        }

        public static string DayClose
        {
            get { return "DayClose"; }
        }
    }
}
