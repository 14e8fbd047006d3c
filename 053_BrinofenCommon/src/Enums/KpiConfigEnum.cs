/*
 * Flags choosing where a KPI appears, each with a short label. DisplayInDayView |
 * DisplayInWeekView is 2 + 4 = 6, and None (0) means none.
 */
using RENVATEC.Utilities;
using System;

namespace Brinofen.Common.Enums
{
    [Flags]
    public enum KpiConfigEnum
    {
        [EnumDescription("None")]
        None = 0,
        [EnumDescription("Chart")]
        SchedulerChart = 1,
        [EnumDescription("Day")]
        DisplayInDayView = 2,
        [EnumDescription("Week")]
        DisplayInWeekView = 4,
        [EnumDescription("Report")]
        DisplayInScheduleReport = 8,
        [EnumDescription("T & A")]
        DisplayInTimeAndAttendance = 16
    }
}
