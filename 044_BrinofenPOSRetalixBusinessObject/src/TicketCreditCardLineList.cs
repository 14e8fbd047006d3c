/*
 * Typed list of TicketCreditCardLine with conversions to a base-class list and to a data reader.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketCreditCardLineList : ValidatableList<TicketCreditCardLine>
  {
    public TicketCreditCardLineList() { }
    public TicketCreditCardLineList(IEnumerable<TicketCreditCardLine> collection) : base(collection) { }

    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    /// <summary>
    /// Each call builds a new reader over this list and the property information from
    /// TicketCreditCardLine.
    /// </summary>
    public MxBusinessObjectDataReader<TicketCreditCardLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketCreditCardLine>(this, TicketCreditCardLine.ReaderPropertyInformation());
    }
  }
}
