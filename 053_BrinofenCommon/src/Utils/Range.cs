/*
 * Models a generic start/end pair over any comparable type. It provides value equality, point
 * containment and intersection, with end-point handling chosen by RangeOption. Subclasses plug in
 * through virtual members: GetIntersect and IsInRange can be overridden. Clone copies the runtime
 * subclass and then calls DeepCloneCopy. Merge and CanJoin are hooks consumed by RangeCollection;
 * here Merge returns its argument and CanJoin is false.
 */
using System;

namespace Brinofen.Common.Utils {
  [Serializable]
  public class Range<T> where T : IComparable<T> {
    public T End { get; set; }
    public T Start { get; set; }

    public enum RangeOption {
      // End Inclusive
      Default,
      // Completely overlaps (excludes equal points)
      Strict,
      // Combines End Inclusive/Exclusive methods. Note the Strict method is aliased to this method.
      // Please see the test cases for examples of results
      EndExclusive
    }

    public Range() { }
    public Range(T start, T end) {
      this.Start = start;
      this.End = end;
    }

    public Range(Range<T> initialiseFrom) {
      this.Start = initialiseFrom.Start;
      this.End = initialiseFrom.End;
    }

    /// <summary>
    /// Compares Start and End through CompareTo rather than by reference. Two nulls are equal; a
    /// single null is not.
    /// </summary>
    public static bool operator ==(Range<T> first, Range<T> second) {
      if (ReferenceEquals(first, null) && ReferenceEquals(second, null)) {
        return true;
      }

      if (ReferenceEquals(first, null) || ReferenceEquals(second, null)) {
        return false;
      }

      return (first.Start.CompareTo(second.Start) == 0 && first.End.CompareTo(second.End) == 0);

    }

    public static bool operator !=(Range<T> first, Range<T> second) {
      return !(first == second);
    }

    public override bool Equals(object obj) {
      var other = obj as Range<T>;
      return (other != null) && (this == other);

    }
    /// <summary>
    /// Scales End by the prime 397 before the xor, so swapping Start and End usually changes the
    /// hash.
    /// </summary>
    public override int GetHashCode() {
      unchecked {
        return (this.End.GetHashCode() * 397) ^ this.Start.GetHashCode();
      }
    }

    public bool IsInRange(T valueToCheck) {
      return IsInRange(valueToCheck, RangeOption.Default);
    }

    public bool IsInRange(T valueToCheck, bool endInclusive) {
      return IsInRange(valueToCheck, endInclusive ? RangeOption.Default : RangeOption.EndExclusive);
    }

    public Range<T> GetIntersect(Range<T> other) {
      return GetIntersect(other, RangeOption.Default);
    }

    public bool Intersects(Range<T> other) {
      return GetIntersect(other) != null;
    }

    public bool Intersects(Range<T> other, RangeOption option) {
      return GetIntersect(other, option) != null;
    }

    public bool Contains(Range<T> other, RangeOption option) {
      return IsInRange(other.Start, option) && IsInRange(other.End, option);
    }

    public bool Contains(Range<T> other) {
      return Contains(other, RangeOption.Default);
    }

    /// <summary>
    /// Only a shared end point counts, in either order. For example, [3,5] and [1,3] are adjacent
    /// through 3, while [1,3] and [1,5] are not.
    /// </summary>
    public bool IsAdjacent(Range<T> other) {
      return this.Start.CompareTo(other.End) == 0 || other.Start.CompareTo(this.End) == 0;
    }

    public virtual void DeepCloneCopy(Range<T> clone) { }

    public virtual Range<T> Merge(Range<T> i) {
      return i;
    }

    public virtual bool CanJoin(Range<T> i) {
      return false;
    }

    /// <summary>
    /// First checks that the ranges are not disjoint, counting touching ends as overlap. Strict and
    /// EndExclusive then discard pairs that only touch: [1,3] with [3,5] gives [3,3] under Default
    /// and null otherwise. The result runs from the later start to the earlier end. It is cloned
    /// from this, so it keeps this instance's runtime type.
    /// </summary>
    public virtual Range<T> GetIntersect(Range<T> other, RangeOption option) {

      var intersects = !(other.End.CompareTo(this.Start) < 0 || other.Start.CompareTo(this.End) > 0);
      if (intersects) {

        switch (option) {
          case RangeOption.Default:
            break;
          // If they meet at an end point in this case they "intersect"
          // But the result's start = end which is an invalid range
          // Therefore this overlap should be disregarded
          case RangeOption.Strict:
          case RangeOption.EndExclusive:
            if (this.End.CompareTo(other.Start) == 0 || other.End.CompareTo(this.Start) == 0) {
              return null;
            }
            break;
        }

        var start = this.Start.CompareTo(other.Start) > 0 ? this.Start : other.Start;
        var end = this.End.CompareTo(other.End) < 0 ? this.End : other.End;
        return Clone(start, end);
      }
      return null;
    }

    /// <summary>
    /// An option outside the three known values returns false instead of throwing.
    /// </summary>
    public virtual bool IsInRange(T valueToCheck, RangeOption option) {
      switch (option) {
        case RangeOption.Default:
          return valueToCheck.CompareTo(this.Start) >= 0 && valueToCheck.CompareTo(this.End) <= 0;
        case RangeOption.Strict:
          return valueToCheck.CompareTo(this.Start) > 0 && valueToCheck.CompareTo(this.End) < 0;
        case RangeOption.EndExclusive:
          return valueToCheck.CompareTo(this.Start) >= 0 && valueToCheck.CompareTo(this.End) < 0;
        default:
          return false;
      }
    }

    /// <summary>
    /// MemberwiseClone keeps the subclass type and its extra fields. DeepCloneCopy then lets the
    /// subclass replace shared references in the copy.
    /// </summary>
    internal Range<T> Clone(T start, T end) {
      var clone = (Range<T>)MemberwiseClone();
      clone.Start = start;
      clone.End = end;
      DeepCloneCopy(clone);
      return clone;
    }
  }
}
