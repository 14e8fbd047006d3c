/*
 * Record contract: string and numeric identifiers, record info, and conversion to a SalesMainList
 * against a header.
 */
using System;

namespace Brinofen.POS.Retalix.BusinessObjects.Interfaces
{
  public interface IRetalixLine : IEquatable<IRetalixLine>
  {
    string UniqueID { get; }
    long TransactionID { get; }

    RetalixRecordInfo RecordInfo { get; }
    SalesMainList ToSalesMain(IRetalixHeader header);
  }
}
