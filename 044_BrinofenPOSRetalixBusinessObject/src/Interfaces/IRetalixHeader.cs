/*
 * Adds a master quantity, a ticket status and a SalesMainList conversion needing no header
 * argument to the line contract.
 */
using System;

namespace Brinofen.POS.Retalix.BusinessObjects.Interfaces
{
  public interface IRetalixHeader : IRetalixLine, IEquatable<IRetalixHeader>
  {
    double MasterQuantity { get; }
    TicketTypeStatus TypeStatus { get; }

    SalesMainList ToSalesMain();
  }
}
