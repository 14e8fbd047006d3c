/*
 * Operator status codes 1 to 4, for closed, opened, signed in and signed out, each with an
 * EnumClassName label; no member is 0.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Enumeration for operator status
    /// </summary>
    internal enum OperatorStatus : short
    {
        [EnumClassName("Operator Closed")]
        OperatorClosed = 1,

        [EnumClassName("Operator Opened")]
        OperatorOpened,

        [EnumClassName("Operator Signed In")]
        OperatorSignedIn,

        [EnumClassName("Operator Signed Out")]
        OperatorSignedOut,
    }
}
