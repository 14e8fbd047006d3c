/*
 * Reads either the regular meter readings or the new-meter records, each for a given date and
 * record-type string.
 */
using System;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IMeterReadingsRepository
    {
        MeterReadingList GetMeterReadingsList(DateTime date, string recordType);
        NewMetersList GetNewMetersList(DateTime queryDate, string recordType);
    }
}
