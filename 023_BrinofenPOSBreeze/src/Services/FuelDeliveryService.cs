/*
 * Hands a date and record type string to the fuel delivery repository resolved through IocHelper
 * and returns its list.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class FuelDeliveryService
    {
        public static FuelDeliveryList GetFuelDelivery(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetFuelDeliveryRepository().GetFuelDeliveryList(date, recordType);
        }
    }
}
