/*
 * Two typed lists, for TicketItemLine and TicketItemLinePromotion, each able to widen its items
 * into a new RetalixLineBase list or wrap itself in a data reader built from its element type's
 * property information.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  [Serializable]
  public class TicketItemLineList : ValidatableList<TicketItemLine>
  {
    public TicketItemLineList() { }
    public TicketItemLineList(IEnumerable<TicketItemLine> collection) : base(collection) { }

    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    public MxBusinessObjectDataReader<TicketItemLine> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketItemLine>(this, TicketItemLine.ReaderPropertyInformation());
    }
  }

  /// <summary>
  /// Same pattern for promotion lines; its reader uses TicketItemLinePromotion's own property
  /// information rather than TicketItemLine's.
  /// </summary>
  [Serializable]
  public class TicketItemLinePromotionList : ValidatableList<TicketItemLinePromotion>
  {
    public TicketItemLinePromotionList() { }
    public TicketItemLinePromotionList(IEnumerable<TicketItemLinePromotion> collection) : base(collection) { }

    /// <summary>
    /// A new list each call; membership changes there do not reach this collection.
    /// </summary>
    public List<RetalixLineBase> ToBusinessObjectList()
    {
      return new List<RetalixLineBase>(ToArray());
    }

    public MxBusinessObjectDataReader<TicketItemLinePromotion> CreateReader()
    {
      return new MxBusinessObjectDataReader<TicketItemLinePromotion>(this, TicketItemLinePromotion.ReaderPropertyInformation());
    }
  }

}
