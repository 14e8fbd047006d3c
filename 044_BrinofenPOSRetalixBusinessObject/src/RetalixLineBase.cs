/*
 * Holds the shared parts of a parsed record line: its source record, a transaction number and a
 * unique ID. Two lines count as equal when both the transaction number and the unique ID match.
 * The ==, != operators, the Equals overloads and GetHashCode all apply that one rule, and derived
 * lines override ToSalesMain to turn themselves into sales rows.
 */
using System;

using Brinofen.Common.Domain;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  public abstract class RetalixLineBase : EntityBase, IRetalixLine, IEquatable<IRetalixLine>
  {
    /// <summary>
    /// Set by the record constructor; the parameterless constructor leaves it null.
    /// </summary>
    protected RetalixRecordInfo _recordInfo;
    /// <summary>
    /// Neither this nor _uniqueID is assigned here, so derived classes must set both; every
    /// equality check below depends on them.
    /// </summary>
    protected long _transactionID;
    protected string _uniqueID;

    public RetalixRecordInfo RecordInfo
    {
      get { return _recordInfo; }
    }
    public long TransactionID
    {
      get { return _transactionID; }
    }
    public string UniqueID
    {
      get { return _uniqueID; }
    }

    /// <summary>
    /// Returns no rows unless a derived line overrides it.
    /// </summary>
    public virtual SalesMainList ToSalesMain(IRetalixHeader header)
    {
      return new SalesMainList();
    }

    #region Constructors
    public RetalixLineBase() { }

    public RetalixLineBase(RetalixRecordInfo record)
    {
      _recordInfo = record;
    }
    #endregion

    #region Operators
    public static bool operator ==(RetalixLineBase a, RetalixLineBase b)
    {
      if (ReferenceEquals(a, b))
        return true;
      // At this point at most one side can be null, because two nulls already matched by reference
      // above.
      if (ReferenceEquals(a, null) || ReferenceEquals(b, null))
        return false;
      if (a.TransactionID != b.TransactionID || a.UniqueID != b.UniqueID)
        return false;
      return true;
    }

    public static bool operator !=(RetalixLineBase a, RetalixLineBase b)
    {
      if (ReferenceEquals(a, b))
        return false;
      if (ReferenceEquals(a, null) || ReferenceEquals(b, null))
        return true;
      if (a.TransactionID != b.TransactionID || a.UniqueID != b.UniqueID)
        return true;
      return false;
    }

    /// <summary>
    /// Hashes only the transaction number, so lines that are equal under == always share a hash
    /// code, while lines in one transaction with different unique IDs share one too.
    /// </summary>
    public override int GetHashCode()
    {
      return (int)(TransactionID);
    }

    public override bool Equals(object obj)
    {
      RetalixLineBase rl = obj as RetalixLineBase;
      if (ReferenceEquals(rl, null))
        return false;
      return (this == rl);
    }

    public virtual bool Equals(IRetalixHeader other)
    {
      if (_transactionID == other.TransactionID && _uniqueID == other.UniqueID)
        return true;
      return false;
    }

    public virtual bool Equals(IRetalixLine other)
    {
      if (_transactionID == other.TransactionID && _uniqueID == other.UniqueID)
        return true;
      return false;
    }
    #endregion
  }
}
