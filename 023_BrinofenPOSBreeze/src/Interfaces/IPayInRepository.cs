/*
 * Reads pay-in records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IPayInRepository
    {
        PayInList GetPayInList(DateTime date, string recordType);
    }
}
