/*
 * Time-clock punch codes 1 to 6 in start and end pairs: ClockIn 1 with ClockOut 2, BreakStart 3
 * with BreakEnd 4, MealStart 5 with MealEnd 6.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Enumerate the punch types
    /// </summary>
    internal enum PunchType : short
    {
        [EnumClassName("ClockIn")]
        ClockIn = 1,

        [EnumClassName("ClockOut")]
        ClockOut,

        [EnumClassName("BreakStart")]
        BreakStart,

        [EnumClassName("BreakEnd")]
        BreakEnd,

        [EnumClassName("MealStart")]
        MealStart,

        [EnumClassName("MealEnd")]
        MealEnd,
    }
}
