/*
 * Reads void records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IVoidsRepository
    {
        VoidsList GetVoidsList(DateTime date, string recordType);
    }
}
