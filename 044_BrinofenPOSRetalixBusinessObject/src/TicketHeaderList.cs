/*
 * TicketHeader collection that can be widened to RetalixLineBase items or wrapped in a reader.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketHeaderList : ValidatableList<TicketHeader>
  {
    // ReSharper disable once UnusedMember.Global

    public TicketHeaderList() { }
    public TicketHeaderList(IEnumerable<TicketHeader> collection) : base(collection) { }

    /// <summary>
    /// Relies on array covariance: the TicketHeader array from ToArray seeds a new RetalixLineBase
    /// list, leaving this list's membership as it was.
    /// </summary>
    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    public MxBusinessObjectDataReader<TicketHeader> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketHeader>(this, TicketHeader.ReaderPropertyInformation());
    }
  }
}
