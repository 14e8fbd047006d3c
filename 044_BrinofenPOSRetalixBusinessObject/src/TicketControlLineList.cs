/*
 * Holds TicketControlLine items and exposes them as a base-typed list or through a data reader.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketControlLineList : ValidatableList<TicketControlLine>
  {
    public TicketControlLineList() { }
    public TicketControlLineList(IEnumerable<TicketControlLine> collection) : base(collection) { }

    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    /// <summary>
    /// The reader gets this list plus the property information TicketControlLine supplies
    /// statically.
    /// </summary>
    public MxBusinessObjectDataReader<TicketControlLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketControlLine>(this, TicketControlLine.ReaderPropertyInformation());
    }
  }
}
