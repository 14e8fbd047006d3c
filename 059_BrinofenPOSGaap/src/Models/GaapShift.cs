/*
 * Identifies one shift. Its EntityId and BusinessDay are copied into every Sales record built from
 * its headers.
 */
using System;

namespace Brinofen.POS.Gaap.Models
{
    public class GaapShift
    {
        public int EntityId { get; set; }
        public int Node { get; set; }
        public int ShiftNumber { get; set; }
        public int SequenceNo { get; set; }
        public DateTime BusinessDay { get; set; }
    }
}
