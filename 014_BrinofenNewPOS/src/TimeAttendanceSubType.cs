/*
 * Exposes the single Total time-and-attendance subtype as a fixed string.
 */
namespace Brinofen.NewPOS
{
    internal class TimeAttendanceSubType
    {
        public static string Total
        {
            get{return "Total";}
        }
    }
}
