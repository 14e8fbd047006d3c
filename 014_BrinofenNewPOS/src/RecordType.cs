/*
 * Maps each record type to a one-letter code, so a record's type is carried by a single character;
 * all seven codes are distinct.
 */
namespace Brinofen.NewPOS
{
    internal class RecordType
    {
        /// <summary>
        /// These are static properties, not constants, so they can't be used as switch case labels.
        /// </summary>
        public static string Header
        {
            get { return "H"; }
        }
        public static string Item
        {
            get { return "I"; }
        }
        public static string Financial
        {
            get { return "F"; }
        }
        public static string Control
        {
            get { return "C"; }
        }
        public static string Service
        {
            get { return "S"; }
        }
        public static string Product
        {
            get { return "P"; }
        }
        public static string TimeAttendance
        {
            get { return "T"; }
        }
    }
}
