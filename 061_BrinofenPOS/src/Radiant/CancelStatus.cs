using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Enumerated values for item CancelStatus flag codes: "Cancelled Statuses":  (1) Cancelled 
    /// Before Total, (2) Cancelled After Total, (4) Cancelled After Tender.
    /// </summary>
    internal enum CancelStatus : short
    {
        [EnumClassName("Not Cancelled")]
        NotCancelled = 0,

        [EnumClassName("Cancelled Before Total")]
        CanceledBeforeTotal,

        /// <summary>
        /// CancelledAfterTotal takes 2 implicitly. Only 0, 1, 2 and 4 are defined, so 3 is not a
        /// named status.
        /// </summary>
        [EnumClassName("Cancelled After Total")]
        CancelledAfterTotal,

        [EnumClassName("Cancelled After Tender")]
        CancelledAfterTender = 4,
    }
}
