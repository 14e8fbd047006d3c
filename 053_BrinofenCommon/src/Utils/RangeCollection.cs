/*
 * Holds ranges keyed and sorted by Start. Adding a range splits any stored ranges it overlaps, and
 * touching pieces can optionally be joined back together. The RangeOption fixed at construction
 * decides what counts as overlap in Add and as containment in lookups. Add depends on each range's
 * Intersects, GetIntersect, Clone and Merge; Compact depends on CanJoin and IsAdjacent.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Brinofen.Common.Utils {
  public class RangeCollection<T> where T : IComparable<T> {
    /// <summary>
    /// Keyed by Start, so no two stored ranges share a start; adding a duplicate key throws.
    /// </summary>
    private readonly SortedList<T, Range<T>> _ranges;
    private bool _autoCompact;
    private Range<T>.RangeOption _rangeOption;

    /// <summary>
    /// Returns a copy of the values in Start order, so callers can enumerate while the collection
    /// changes.
    /// </summary>
    public IEnumerable<Range<T>> Ranges { get { return this._ranges.Values.ToArray(); } }

    /// <summary>
    /// Switching this on compacts at once, and every later Add compacts too.
    /// </summary>
    public bool AutoCompact {
      get {
        return this._autoCompact;
      }
      set {
        if (value != this._autoCompact) {
          this._autoCompact = value;
          if (value) {
            Compact();
          }
        }
      }
    }

    /// <summary>
    /// An empty collection gives default(T), e.g. DateTime.MinValue for dates.
    /// </summary>
    public T Start {
      get {
        if (this._ranges.Count == 0) {
          return default(T);
        }
        return this._ranges.Values.First().Start;
      }
    }
    /// <summary>
    /// This is the End of the range with the greatest Start, which need not be the greatest End
    /// stored.
    /// </summary>
    public T End {
      get {
        if (this._ranges.Count == 0) {
          return default(T);
        }
        return this._ranges.Values.Last().End;
      }
    }

    public RangeCollection(Range<T>.RangeOption rangeOption) {
      this._ranges = new SortedList<T, Range<T>>();
      this._rangeOption = rangeOption;
    }
    public RangeCollection(Range<T> range, Range<T>.RangeOption rangeOption) : this(rangeOption) {
      if (range.End.CompareTo(range.Start) < 0) {
        throw new System.IO.InvalidDataException();
      }

      this._ranges.Add(range.Start, range);
    }

    internal RangeCollection(IEnumerable<Range<T>> ranges, Range<T>.RangeOption rangeOption) : this(rangeOption) {
      foreach (var range in ranges) {
        this._ranges.Add(range.Start, range);
      }
    }

    /// <summary>
    /// Walks the overlapping stored ranges in Start order, carving "rest" (the unprocessed part of
    /// the new range) into pieces. Each step adds the leading piece from whichever range starts
    /// first, then the merged intersect, then any trailing part of the stored range. A trailing
    /// part of rest becomes the new rest. For example, with [2,6] stored, adding [0,4] yields
    /// [0,2], [2,4] and [4,6].
    /// </summary>
    public void Add(Range<T> range) {
      var overlaps = _ranges.Values.Where(x => x.Intersects(range, this._rangeOption)).ToList();
      var added = new List<Range<T>>();
      if (overlaps.Count > 0) {
        var rest = range;
        Range<T> tail = null;
        foreach (var overlap in overlaps) {
          var intersect = rest.GetIntersect(overlap, this._rangeOption);
          // intersect != null because overlap implies intersect
          // This should point to ranges on either side of the intersect

          if (overlap.Start.CompareTo(rest.Start) < 0) {
            added.Add(overlap.Clone(overlap.Start, intersect.Start));
          } else if (rest.Start.CompareTo(overlap.Start) < 0) {
            added.Add(rest.Clone(rest.Start, intersect.Start));
          }

          added.Add(overlap.Merge(intersect));

          tail = null;
          if (overlap.End.CompareTo(rest.End) > 0) {
            added.Add(overlap.Clone(rest.End, overlap.End));
          } else if (rest.End.CompareTo(overlap.End) > 0) {
            tail = rest.Clone(overlap.End, rest.End);
            rest = tail;
          }
        }
        if (tail != null) {
          added.Add(tail);
        }
      } else {
        added.Add(range);
      }

      // Removals run before additions because the new pieces can reuse the keys of removed ranges.
      foreach (var r in overlaps) {
        _ranges.Remove(r.Start);
      }

      foreach (var r in added) {
        _ranges.Add(r.Start, r);
      }

      if (this.AutoCompact) {
        Compact();
      }
    }

    /// <summary>
    /// Scans in Start order for the first TRange that contains point under the collection's option
    /// or starts after it. Returns null if none qualifies.
    /// </summary>
    public Range<T> GetRangeOfTypeContainingOrAfter<TRange>(T point) { return this._ranges.Values.FirstOrDefault(x => x is TRange && (x.IsInRange(point, this._rangeOption) || x.Start.CompareTo(point) > 0)); }

    /// <summary>
    /// Groups consecutive ranges where the previous one CanJoin the next and the two share an end
    /// point. Each group is replaced by one range from its first Start to its last End, cloned from
    /// the first member. Because the base CanJoin returns false, plain ranges never merge.
    /// </summary>
    public void Compact() {
      var compiled = new List<List<Range<T>>>();
      List<Range<T>> last = null;

      foreach (var next in _ranges.Values) {
        var lastRange = last == null ? null : last.Last();
        var joins2 = last != null && lastRange.CanJoin(next);
        if (!joins2 || !lastRange.IsAdjacent(next)) {
          last = new List<Range<T>>();
          last.Add(next);
          compiled.Add(last);
          continue;
        }
        last.Add(next);
      }


      _ranges.Clear();
      foreach (var list in compiled) {
        var merged = Join(list);
        _ranges.Add(merged.Start, merged);
      }
    }

    private static Range<T> Join(IEnumerable<Range<T>> ranges) {
      var start = ranges.First().Start;
      var end = ranges.Last().End;

      return ranges.First().Clone(start, end);
    }
  }
}
