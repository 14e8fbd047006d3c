/*
 * Reads tank dip records that match a date and a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface ITankDipsRepository
    {
        TankDipsList GetTankDipsList(DateTime date, string recordType);
    }
}
