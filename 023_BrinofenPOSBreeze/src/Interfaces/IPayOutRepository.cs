/*
 * Reads pay-out records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IPayOutRepository
    {
        PayOutList GetPayOutList(DateTime date, string recordType);
    }
}
