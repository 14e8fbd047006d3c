/*
 * Bit flags naming rule violations, so one value can hold several. Work restriction checks use
 * bits 0 to 9 (1 to 512), break restriction checks use bits 10 to 16 (1024 to 65536), and two
 * labour restriction exclusions use bits 17 and 18. Each member carries a readable label through
 * EnumDescription.
 */
using RENVATEC.Utilities;
using System;

namespace Brinofen.Common.Enums
{
    /// <summary>
    /// Values combine with |. For example, WorkRestriction_Min |
    /// BreakRestriction_InsufficientBreakLength is 1 + 8192 = 8193, and (v &amp;
    /// WorkRestriction_Min) != 0 tests a single flag. All members set together give 524287.
    /// </summary>
    [Flags]
    public enum ViolationCriteria
    {
        [EnumDescription("None")]
        None = 0,

        [EnumDescription("WorkRestriction: Minimum value")]
        WorkRestriction_Min = 1,

        [EnumDescription("WorkRestriction: Maximum value")]
        WorkRestriction_Max = 2,

        [EnumDescription("WorkRestriction: Consecutive days")]
        WorkRestriction_ConsecutiveDays = 4,

        [EnumDescription("WorkRestriction: Consecutive no-days")]
        WorkRestriction_ConsecutiveNoDays = 8,

        [EnumDescription("WorkRestriction: No shifts")]
        WorkRestriction_NoShifts = 16,

        [EnumDescription("WorkRestriction: Overtime hours")]
        WorkRestriction_OvertimeHours = 32,

        [EnumDescription("WorkRestriction: Penalty hours")]
        WorkRestriction_PenaltyHours = 64,

        [EnumDescription("WorkRestriction: Shift hours")]
        WorkRestriction_ShiftHours = 128,

        [EnumDescription("WorkRestriction: Shifts")]
        WorkRestriction_Shifts = 256,

        [EnumDescription("WorkRestriction: Working hours")]
        WorkRestriction_WorkingHours = 512,


        /// <summary>
        /// Break checks start at 1024, the bit after WorkRestriction_WorkingHours (512), so they
        /// never overlap work checks.
        /// </summary>
        [EnumDescription("BreakRestriction: Insufficient Breaks Taken")]
        BreakRestriction_InsufficientBreaksTaken = 1024,

        [EnumDescription("BreakRestriction: Taken Too Close To Shift End")]
        BreakRestriction_TakenTooCloseToShiftEnd = 2048,

        [EnumDescription("BreakRestriction: Taken Too Close To Shift Start")]
        BreakRestriction_TakenTooCloseToShiftStart = 4096,

        [EnumDescription("BreakRestriction: Insufficient Break Length")]
        BreakRestriction_InsufficientBreakLength = 8192,

        [EnumDescription("BreakRestriction: Incorrect Break Time")]
        BreakRestriction_IncorrectBreakTime = 16384,

        [EnumDescription("BreakRestriction: Break Scheduled Over Peak Period")]
        BreakRestriction_ScheduledOverPeakPeriod = 32768,

        [EnumDescription("BreakRestriction: Too Many Employees On Break At The Same Time")]
        BreakRestriction_TooManyEmployeesOnBreakAtSameTime = 65536,

        /// <summary>
        /// A new member must take 524288, the next free power of two, to avoid overlapping these
        /// last two bits.
        /// </summary>
        [EnumDescription("LabourRestriction: Exclude From Schedule Validation Summary")]
        LabourRestriction_ExcludeFromScheduleValidationSummary = 131072,

        [EnumDescription("LabourRestriction: Exclude From Shift Validation Summary")]
        LabourRestriction_ExcludeFromShiftValidationSummary = 262144
    }
}
