/*
 * Carries one tbSalesMain row as an immutable value: the constructor takes every column
 * positionally and the get-only properties return them, so changing a row means building a new
 * SalesMain. SalesMainList adds no members to List<SalesMain>, so its header-first order holds
 * only if callers add rows in that order.
 */
using System;
using System.Collections.Generic;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  /// <summary>
  /// One tbSalesMain row built from a Retalix record (ToSalesMain) and written by
  /// Services.SalesMainService through Data.SalesMainRepository.
  /// </summary>
  public class SalesMain
  {
    /// <summary>
    /// Several neighbouring parameters share a type, such as sequenceNo, flag and applyTax, so
    /// swapped arguments compile and fill the wrong columns. The order matches
    /// Data.SalesMainRepository.Insert's parameters, except that Insert has no synced or dateAdded.
    /// </summary>
    public SalesMain(long? salesMainID, string recordType, long? transactionID, string recordSubType, int? entityID,
      int? registerID, DateTime? pollDate, double pollCount, decimal pollAmount, int? clerkID, string clerkName,
      string customerID, int synced, long pLUCodeID, string pLUCode, int sequenceNo, int flag, int applyTax,
      decimal? itemTax, string priceLevel, DateTime? dateAdded, string subTypeDescription, long? pOSTransactionID,
      int? transactionVersion, long? parentId, DateTime? businessDay)
    {
      SalesMainID = salesMainID;
      RecordType = recordType;
      TransactionID = transactionID;
      RecordSubType = recordSubType;
      EntityID = entityID;
      RegisterID = registerID;
      PollDate = pollDate;
      PollCount = pollCount;
      PollAmount = pollAmount;
      ClerkID = clerkID;
      ClerkName = clerkName;
      CustomerID = customerID;
      Synced = synced;
      PLUCodeID = pLUCodeID;
      PLUCode = pLUCode;
      SequenceNo = sequenceNo;
      Flag = flag;
      ApplyTax = applyTax;
      ItemTax = itemTax;
      PriceLevel = priceLevel;
      DateAdded = dateAdded;
      SubTypeDescription = subTypeDescription;
      POSTransactionID = pOSTransactionID;
      TransactionVersion = transactionVersion;
      ParentId = parentId;
      BusinessDay = businessDay;
    }

    public long? SalesMainID { get; }
    public string RecordType { get; }
    public long? TransactionID { get; }
    public string RecordSubType { get; }
    public int? EntityID { get; }
    public int? RegisterID { get; }
    /// <summary>
    /// Data.SalesMainRepository.Insert takes this as a non-nullable DateTime and stores it
    /// formatted to the second, so 10:15:30.750 is written as 10:15:30.
    /// </summary>
    public DateTime? PollDate { get; }
    public double PollCount { get; }
    public decimal PollAmount { get; }
    public int? ClerkID { get; }
    public string ClerkName { get; }
    public string CustomerID { get; }
    public int Synced { get; }
    public long PLUCodeID { get; }
    public string PLUCode { get; }
    public int SequenceNo { get; }
    public int Flag { get; }
    public int ApplyTax { get; }
    public decimal? ItemTax { get; }
    public string PriceLevel { get; }
    public DateTime? DateAdded { get; }
    public string SubTypeDescription { get; }
    public long? POSTransactionID { get; }
    /// <summary>
    /// CheckUniqueVersion_Scalar matches on this column, together with EntityID, TransactionID,
    /// PollDate and BusinessDay, when counting a version's header rows.
    /// </summary>
    public int? TransactionVersion { get; }
    public long? ParentId { get; }
    public DateTime? BusinessDay { get; }
  }

  /// <summary>
  /// The rows of one ticket or reading: the header's rows first, then its lines' rows.
  /// </summary>
  public class SalesMainList : List<SalesMain>
  {
  }
}
