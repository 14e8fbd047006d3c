/*
 * Reads end-of-day records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IEndDayRepository
    {
        EndDayList GetEndDayList(DateTime date, string recordType);
    }
}
