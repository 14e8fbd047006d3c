/*
 * Cashier status codes 1 to 5, each tagged with an EnumClassName label, with a short underlying
 * type and no member for zero.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    internal enum CashierStatusType : short
    {
        [EnumClassName("Open")]
        Open = 1,

        [EnumClassName("Signed In")]
        SignedIn,

        [EnumClassName("Signed Out")]
        SignedOut,

        [EnumClassName("Closed")]
        Closed,

        [EnumClassName("Settled")]
        Settled,
    }
}
