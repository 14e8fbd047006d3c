/*
 * Reads pump test records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IPumpTestRepository
    {
        PumpTestList GetPumpTestList(DateTime date, string recordType);
    }
}
