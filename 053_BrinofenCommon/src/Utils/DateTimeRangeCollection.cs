using System;
using System.Collections.Generic;

namespace Brinofen.Common.Utils
{
  /// <summary>
  /// Specific implementation for DateTime which can join itself to adjacent ranges.
  /// </summary>
  public class DateTimeRangeCollection : RangeCollection<DateTime>
  {
    /// <summary>
    /// Every collection uses EndExclusive, so ranges that only touch are not split against each
    /// other.
    /// </summary>
    public DateTimeRangeCollection() : base(Range<DateTime>.RangeOption.EndExclusive) { }
    public DateTimeRangeCollection(DateTimeRange range) : base(range, Range<DateTime>.RangeOption.EndExclusive) { }
    internal DateTimeRangeCollection(IEnumerable<DateTimeRange> ranges) : base(ranges, Range<DateTime>.RangeOption.EndExclusive) { }
  }
}
