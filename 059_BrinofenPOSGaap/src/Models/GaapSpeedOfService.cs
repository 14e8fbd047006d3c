/*
 * Holds the timestamps of one order's path through ordering, kitchen bumps, recalls, payment,
 * packing, receipt and pickup.
 */
using System;

namespace Brinofen.POS.Gaap.Models
{
    public class GaapSpeedOfService
    {
        /// <summary>
        /// These fields are non-nullable DateTime values, so any time not set stays
        /// DateTime.MinValue rather than null. Readers must treat that value as missing.
        /// </summary>
        public DateTime FirstOrderedTime { get; set; }
        public DateTime FirstLineTime { get; set; }
        public DateTime LastOrderedTime { get; set; }
        public DateTime TransactionDoneTime { get; set; }
        public DateTime BumpFromPackerTime { get; set; }
        public DateTime BumpFromControllerTime { get; set; }
        public DateTime LastBumpFromKDS { get; set; }
        public DateTime LastRecalledTime { get; set; }
        public DateTime LastRecalledBumpTime { get; set; }
        public DateTime PaymentStartTime { get; set; }
        public DateTime OrderDoneTime { get; set; }
        public DateTime PickupTime { get; set; }
        public DateTime LastPosPickupTime { get; set; }
        public DateTime ReceivedTime { get; set; }
        public DateTime PackedTime { get; set; }
    }
}
