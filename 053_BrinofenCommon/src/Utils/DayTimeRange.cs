using System;
using System.Runtime.CompilerServices;

namespace Brinofen.Common.Utils {


  [Serializable]
  public class DayTimeRange : TimeRange {
    /// <summary>
    /// Ranges that cross midnight keep End past 24:00 instead of wrapping, so End can run up to
    /// 48:00.
    /// </summary>
    private static readonly TimeSpan Day = TimeSpan.FromHours(24);
    private static readonly TimeSpan MaxEnd = TimeSpan.FromHours(48);

    public DayTimeRange(string start, string end)
        : this(TimeSpan.Parse(start), TimeSpan.Parse(end)) {
    }

    public DayTimeRange(Range<TimeSpan> initialiseFrom)
        : this(initialiseFrom.Start, initialiseFrom.End) {
    }

    /// <summary>
    /// Carries the elapsed time onto the start time of day, e.g. 22:00 to 02:00 next day gives
    /// 22:00 to 26:00.
    /// </summary>
    public DayTimeRange(DateTime start, DateTime end)
        : this(start.TimeOfDay, start.TimeOfDay + (end - start)) {
      if (end < start) {
        throw new ArgumentException("start must be on or before end", "start") { Data = { { "start", start }, { "end", end } } };
      }
    }

    /// <summary>
    /// Start must lie within one day; an end earlier than start is moved to the next day, e.g.
    /// 22:00 to 02:00 becomes 22:00 to 26:00.
    /// </summary>
    public DayTimeRange(TimeSpan start, TimeSpan end) {
      // Validate inputs
      if (start < TimeSpan.Zero || start >= Day) {
        throw new ArgumentException("start must be between 00:00 and 24:00 exclusive.", "start") { Data = { { "start", start }, { "end", end } } };
      }
      if (end < TimeSpan.Zero || end >= MaxEnd) {
        throw new ArgumentException("end must be between 00:00 and 48:00 exclusive.", "end") { Data = { { "start", start }, { "end", end } } };
      }
      if (end < start) {
        end = end.Add(Day);
      }
      var span = end - start;
      span = span.Duration(); // Always positive
      // Example: 10:00 to 35:00 passes both range checks but spans 25 hours and is rejected.
      if (span.TotalHours > 24) {
        throw new ArgumentException("The total duration between start and end can't exceed 24 hours.", "end");
      }

      Start = start;
      End = end;
    }

    public override Range<TimeSpan> GetIntersect(Range<TimeSpan> other, RangeOption option) {
      if (other == null) {
        return null;
      }

      var thisStart = Start;
      var thisEnd = End;
      var otherStart = other.Start;
      var otherEnd = other.End;

      // A range spans midnight only when End lies beyond 24:00; ending exactly at 24:00 does not
      // count.
      var thisSpansMidnight = thisEnd > Day;
      var otherSpansMidnight = otherEnd > Day;

      // No need to test intersection if equal
      if (this == other || (thisStart == otherStart && thisEnd == otherEnd)) {
        return Clone(thisStart, thisEnd);
      }

      // If other is not DTR, don't split its range.
      if (!(other is DayTimeRange)) {
        // Plain ranges are compared as they stand, with no wrap-around part.
        thisSpansMidnight = false;
        otherSpansMidnight = false;
      }

      // Both run past midnight, so they share the midnight instant and always overlap.
      if (thisSpansMidnight && otherSpansMidnight) {
        return Clone(Max(thisStart, otherStart), Min(thisEnd, otherEnd));
      }

      // If neither test gave it away, do the comparison the original way.
      switch (option) {
        case RangeOption.Default: // Old code with EndInclusive on the first comparison.
          if (thisStart <= otherEnd && thisEnd >= otherStart) {
            return Clone(Max(thisStart, otherStart), Min(thisEnd, otherEnd));
          }
          break;

        // Both RangeOption.Strict and RangeOption.EndExclusive 
        // cases are identical because thiss code only handles reversed end points. 
        // The EndInclusive/Exclusive behaviour should be handled by SplitIntoNonMidnightSpanning
        case RangeOption.Strict:
        case RangeOption.EndExclusive: // Copy of RangeOption.EndExclusive, but with EndExclusive bits
          if (thisStart < otherEnd && thisEnd > otherStart) {
            return Clone(Max(thisStart, otherStart), Min(thisEnd, otherEnd));
          }
          break;
        default:
          throw new NotSupportedException();
      }

      // If this doesn't span midnight, it won't have any other intersect
      if (!thisSpansMidnight && !otherSpansMidnight) {
        return null;
      }


      // Otherwise, handle the spans
      // Make a clone of the old values to be adjusted
      if (thisSpansMidnight)
      {
          // Retry with the part after midnight, e.g. 22:00 to 26:00 becomes 00:00 to 02:00.
          thisStart = TimeSpan.Zero;
          thisEnd = thisEnd.Add(-Day);
      }
      if (otherSpansMidnight)
      {
          otherStart = TimeSpan.Zero;
          otherEnd = otherEnd.Add(-Day);
      }

      switch (option) {
        case RangeOption.Default: // Old code with EndInclusive on the first comparison.
          if (thisStart <= otherEnd && thisEnd >= otherStart) {
            return Clone(Max(thisStart, otherStart), Min(thisEnd, otherEnd));
          }
          break;

        // Both RangeOption.Strict and RangeOption.EndExclusive 
        // cases are identical because this code only handles reversed end points.
        // The EndInclusive/Exclusive behaviour should be handled by SplitIntoNonMidnightSpanning
        case RangeOption.Strict:
        case RangeOption.EndExclusive: // Copy of RangeOption.EndExclusive, but with EndExclusive bits
          if (thisStart < otherEnd && thisEnd > otherStart) {
            return Clone(Max(thisStart, otherStart), Min(thisEnd, otherEnd));
          }
          break;
        default:
          throw new NotSupportedException();
      }

      return null;
    }

    [MethodImpl(MethodImplOptions.AggressiveInlining)]
    public override TimeRange GetIntersect(TimeRange other) {
      return GetIntersect(other, RangeOption.EndExclusive);
    }

    /// <summary>
    /// Casting to the base type calls the overload that handles midnight wrap-around.
    /// </summary>
    public override TimeRange GetIntersect(TimeRange other, RangeOption option) {
      var r = GetIntersect((Range<TimeSpan>)other, option);
      return r != null ? new TimeRange(r) : null;
    }

    public override bool IsInRange(TimeSpan valueToCheck, RangeOption option) {
      if (valueToCheck < TimeSpan.Zero || valueToCheck >= MaxEnd) {
        throw new ArgumentException("valueToCheck must be between 00:00 and 48:00 exclusive.", "valueToCheck") { Data = { { "valueToCheck", valueToCheck } } };
      }
      // Values on the second day are folded back onto the first, e.g. 25:00 becomes 01:00.
      if (valueToCheck >= Day) {
        valueToCheck = valueToCheck.Add(-Day);
      }

      var thisStart = Start;
      var thisEnd = End;
      var thisSpansMidnight = thisEnd > Day;

      switch (option) {
        case RangeOption.Default: // Old code with EndInclusive on the first comparison.
          if (valueToCheck >= thisStart && valueToCheck <= thisEnd) {
            return true;
          }
          break;
        case RangeOption.Strict:
          if (valueToCheck > thisStart && valueToCheck < thisEnd) {
            return true;
          }
          break;
        case RangeOption.EndExclusive:
          if (valueToCheck >= thisStart && valueToCheck < thisEnd) {
            return true;
          }
          break;
        default:
          throw new NotSupportedException();
      }

      if (!thisSpansMidnight) {
        return false;
      }

      // Second chance: test the folded value against the after-midnight part, 00:00 to End minus
      // 24h.
      thisStart = TimeSpan.Zero;
      thisEnd = thisEnd.Add(-Day);
      switch (option) {
        case RangeOption.Default:
          return valueToCheck >= thisStart && valueToCheck <= thisEnd;
        case RangeOption.Strict:
        case RangeOption.EndExclusive:
          return valueToCheck >= thisStart && valueToCheck < thisEnd;
        default:
          throw new NotSupportedException();
      }
    }

    private static TimeSpan Max(TimeSpan a, TimeSpan b) {
      return a > b ? a : b;
    }
    private static TimeSpan Min(TimeSpan a, TimeSpan b) {
      return a < b ? a : b;
    }
  }
}
