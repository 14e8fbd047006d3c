/*
 * Violation categories with labels. Values are 10, 20 and 30 without [Flags], and 10 | 20 equals
 * 30, so compare them for equality and never combine them.
 */
using RENVATEC.Utilities;

namespace Brinofen.Common.Enums
{
    public enum ViolationType
    {
        [EnumDescription("None")]
        None = 0,

        [EnumDescription("Break Restriction")]
        BreakRestriction = 10,

        [EnumDescription("Work Restriction - Shifted Employee Rule")]
        WorkRestriction = 20,

        [EnumDescription("Work Restriction - Unshifted Employee Rule")]
        WorkRestriction_Unshifted_Employee_Rule = 30
    }
}
