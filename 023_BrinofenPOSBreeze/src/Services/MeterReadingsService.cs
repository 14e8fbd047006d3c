/*
 * Offers two reads on the meter readings repository, each taking a date and record type string:
 * the meter readings list and the new meters list.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class MeterReadingsService
    {
        public static MeterReadingList GetMeterReadings(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetMeterReadingsRepository().GetMeterReadingsList(date, recordType);
        }

        public static NewMetersList GetNewMeters(DateTime queryDate, string recordType)
        {
            return IocHelper.BreezeFactory.GetMeterReadingsRepository().GetNewMetersList(queryDate, recordType);
        }
    }
}
