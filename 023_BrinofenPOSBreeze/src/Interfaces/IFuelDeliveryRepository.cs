/*
 * Reads fuel delivery records for one date, filtered by a record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IFuelDeliveryRepository
    {
        FuelDeliveryList GetFuelDeliveryList(DateTime date, string recordType);
    }
}
