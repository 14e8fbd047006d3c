/*
 * Reads start-of-shift records for one date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IStartShiftRepository
    {
        StartShiftList GetStartShiftList(DateTime date, string recordType);
    }
}
