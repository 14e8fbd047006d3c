/*
 * Holds TicketTenderLine items and hands them out as a RetalixLineBase list or through a data
 * reader.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketTenderLineList : ValidatableList<TicketTenderLine>
  {
    public TicketTenderLineList() { }
    public TicketTenderLineList(IEnumerable<TicketTenderLine> collection) : base(collection) { }

    /// <summary>
    /// ToArray's TicketTenderLine array seeds a new base-typed list via array covariance, so this
    /// list's membership stays unchanged.
    /// </summary>
    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    public MxBusinessObjectDataReader<TicketTenderLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketTenderLine>(this, TicketTenderLine.ReaderPropertyInformation());
    }
  }
}
