/*
 * Specializes the generic range for DateTime values. It adds duration helpers, two ways to list
 * points across the range, an intersect typed as DateTimeRange, and ordering by start. Equality
 * and intersection logic come from the base range.
 */
using System;
using System.Collections.Generic;

namespace Brinofen.Common.Utils
{
  [Serializable]
  public class DateTimeRange : Range<DateTime>,
                            IComparable<DateTimeRange>
  {
    public DateTimeRange() { }
    public DateTimeRange(DateTime start, DateTime end)
      : base(start, end)     
    {      
    }

    public DateTimeRange(string start, string end)
      : base(DateTime.Parse(start), DateTime.Parse(end))
    {      
    }

    public DateTimeRange(Range<DateTime> initialiseFrom)
    {

      this.Start = initialiseFrom.Start;
      this.End = initialiseFrom.End;
    }

    public TimeSpan Difference()
    {
      return this.End.Subtract(this.Start);
    }

    public List<DateTime> ToDateList()
    {
      return ToDateList(new TimeSpan(1, 0, 0, 0));
    }

    /// <summary>
    /// Starts at midnight of Start and keeps each step that is on or before End, so End is included
    /// if a step lands on it. For example, 1 Jan 15:00 to 3 Jan 00:00 in one-day steps gives 1, 2
    /// and 3 Jan. splitInto must be positive for the loop to finish.
    /// </summary>
    public List<DateTime> ToDateList(TimeSpan splitInto)
    {
      var currentDate = this.Start.Date;
      var results = new List<DateTime>();

      while (currentDate <= this.End)
      {
        results.Add(currentDate.Date);
        currentDate = currentDate + splitInto;
      }
      return results;
    }

    /// <summary>
    /// Keeps the time of Start and excludes End. For example, 09:00 to 10:00 in 20-minute steps
    /// gives 09:00, 09:20 and 09:40.
    /// </summary>
    public List<DateTime> ToDateListIntervals(TimeSpan splitInto)
    {
      var currentDate = this.Start;
      var results = new List<DateTime>();

      while (currentDate < this.End)
      {
        results.Add(currentDate);
        currentDate = currentDate + splitInto;
      }
      return results;
    }

    /// <summary>
    /// Uses the base Default option, so ranges that only touch give a zero-length range rather than
    /// null.
    /// </summary>
    public DateTimeRange GetIntersect(Range<DateTime> other)
    {
      var intersect = base.GetIntersect(other);
      if (intersect == null) return null;
      return new DateTimeRange(intersect.Start, intersect.End);
    }

    public override string ToString()
    {
      return string.Format("[DateRange] {0:g} - {1:g}", this.Start, this.End);
    }

    public string ToString(string format)
    {
      return string.Format(format, this.Start, this.End);
    }

    /// <summary>
    /// Orders by Start alone, so ranges with equal starts compare as equal whatever their ends.
    /// </summary>
    public int CompareTo(DateTimeRange other)
    {
      return this.Start.CompareTo(other.Start);
    }

    public double Minutes
    {
      get {
        return (this.End - this.Start).TotalMinutes;
      }
    }
  }

}
