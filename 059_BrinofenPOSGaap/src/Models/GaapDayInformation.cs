/*
 * Carries one business day's shift range, location and completion time. IsEndOfDay is true only
 * when Finalized is exactly "T".
 */
using System;

namespace Brinofen.POS.Gaap.Models
{
    public class GaapDayInformation
    {
        public int EntityId { get; set; }
        public int FirstShift { get; set; }
        public int LastShift { get; set; }
        public int Node { get; set; }
        public int Location { get; set; }
        public string Finalized { get; set; }
        public DateTime CompletedOn { get; set; }
        public DateTime BusinessDay { get; set; }
        public bool IsEndOfDay { get { return Finalized == "T"; } }
    }
}
