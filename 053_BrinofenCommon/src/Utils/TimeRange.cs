/*
 * Specializes the generic range for TimeSpan times of day. It adds a DateTime constructor,
 * intersects typed as TimeRange, and duration in minutes or hours.
 */
using System;

namespace Brinofen.Common.Utils
{
  [Serializable]
  public class TimeRange : Range<TimeSpan>,
                               IComparable<TimeRange>
  {
    public TimeRange() { }
    public TimeRange(TimeSpan start, TimeSpan end)
      : base(start, end)
    {
    }

    public TimeRange(string start, string end)
      : base(TimeSpan.Parse(start), TimeSpan.Parse(end))
    {      
    }

    public TimeRange(Range<TimeSpan> initialiseFrom)
      : base(initialiseFrom)
    {

    }

    /// <summary>
    /// Takes the time of day of start and adds the whole elapsed time, so End can pass 24:00. For
    /// example, 22:00 to 02:00 the next day gives 22:00 to 26:00.
    /// </summary>
    public TimeRange(DateTime start, DateTime end)
    {
      this.Start = start.TimeOfDay;
      this.End = start.TimeOfDay + (end - start);
    }

    public DateTime? BaseDate { get; set; }

    /// <summary>
    /// Copies the intersect into a new TimeRange, so neither the subclass type nor BaseDate carries
    /// over.
    /// </summary>
    public virtual TimeRange GetIntersect(TimeRange other)
    {
      var intersect = base.GetIntersect(other);
      if (intersect == null) return null;
      var tr = new TimeRange(intersect.Start, intersect.End);             
      return tr;
    }

    public virtual TimeRange GetIntersect(TimeRange other, RangeOption option)
    {
      var intersect = base.GetIntersect(other, option);
      if (intersect == null) return null;
      var tr = new TimeRange(intersect.Start, intersect.End);
      return tr;
    }

    public TimeSpan Difference()
    {
      return End - Start;
    }

    public double Minutes
    {
      get { return this.Difference().TotalMinutes; }
    }

    public double Hours
    {
      get { return this.Difference().TotalHours; }
    }

    /// <summary>
    /// Orders by Start only.
    /// </summary>
    public int CompareTo(TimeRange other)
    {
      return this.Start.CompareTo(other.Start);
    }
  }
}
