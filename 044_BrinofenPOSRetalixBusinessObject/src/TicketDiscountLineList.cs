/*
 * Typed list of TicketDiscountLine, widened to RetalixLineBase or exposed through a data reader on
 * demand.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketDiscountLineList : ValidatableList<TicketDiscountLine>
  {
    public TicketDiscountLineList() { }
    public TicketDiscountLineList(IEnumerable<TicketDiscountLine> collection) : base(collection) { }

    /// <summary>
    /// Each call returns a fresh list, so callers may add or remove base-typed lines without
    /// touching this collection.
    /// </summary>
    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    public MxBusinessObjectDataReader<TicketDiscountLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketDiscountLine>(this, TicketDiscountLine.ReaderPropertyInformation());
    }
  }
}
