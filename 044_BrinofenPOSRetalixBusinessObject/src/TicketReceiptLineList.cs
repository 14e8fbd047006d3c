/*
 * Typed list of TicketReceiptLine that converts to a RetalixLineBase list or a data reader.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketReceiptLineList : ValidatableList<TicketReceiptLine>
  {
    public TicketReceiptLineList() { }
    public TicketReceiptLineList(IEnumerable<TicketReceiptLine> collection) : base(collection) { }

    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    /// <summary>
    /// Creates a new reader on each call over this list and TicketReceiptLine's property
    /// information.
    /// </summary>
    public MxBusinessObjectDataReader<TicketReceiptLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketReceiptLine>(this, TicketReceiptLine.ReaderPropertyInformation());
    }
  }
}
