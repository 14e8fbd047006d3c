/*
 * Typed list of TicketCheckLine, convertible to a RetalixLineBase list or wrapped in a data
 * reader.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketCheckLineList : ValidatableList<TicketCheckLine>
  {
    // ReSharper disable once UnusedMember.Global

    public TicketCheckLineList() { }
    public TicketCheckLineList(IEnumerable<TicketCheckLine> collection) : base(collection) { }

    /// <summary>
    /// Array covariance turns ToArray's result into a new RetalixLineBase list; adding or removing
    /// there leaves this list unchanged.
    /// </summary>
    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    public MxBusinessObjectDataReader<TicketCheckLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketCheckLine>(this, TicketCheckLine.ReaderPropertyInformation());
    }
  }
}
