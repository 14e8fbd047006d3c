/*
 * Forwards a date and record type string to the tank dips repository and returns its TankDipsList.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class TankDipsService
    {
        public static TankDipsList GetTankDips(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetTankDipsRepository().GetTankDipsList(date, recordType);
        }
    }
}
