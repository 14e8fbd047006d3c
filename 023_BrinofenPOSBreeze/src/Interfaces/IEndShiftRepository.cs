/*
 * Reads end-of-shift records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IEndShiftRepository
    {
        EndShiftList GetEndShiftList(DateTime date, string recordType);
    }
}
