/*
 * Reads operator-entered total records for one date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IOpEnteredTotalsRepository
    {
        OpEnteredTotalsList GetOpEnteredTotalsList(DateTime date, string recordType);
    }
}
