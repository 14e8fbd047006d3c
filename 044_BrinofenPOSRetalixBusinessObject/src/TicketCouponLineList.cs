/*
 * Collection of TicketCouponLine records, offered as a RetalixLineBase list or as a data reader.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketCouponLineList : ValidatableList<TicketCouponLine>
  {
    public TicketCouponLineList() { }
    public TicketCouponLineList(IEnumerable<TicketCouponLine> collection) : base(collection) { }

    /// <summary>
    /// Builds a separate list from ToArray's result, which passes as RetalixLineBase items through
    /// array covariance.
    /// </summary>
    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    public MxBusinessObjectDataReader<TicketCouponLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketCouponLine>(this, TicketCouponLine.ReaderPropertyInformation());
    }
  }
}
