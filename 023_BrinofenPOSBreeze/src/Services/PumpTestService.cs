/*
 * Passes a date and record type string to PumpTestRepository, whose query leaves out tests already
 * matched for that type.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class PumpTestService
    {
        public static PumpTestList GetPumpTest(DateTime date, string recordType)
        {
            return IocHelper.BreezeFactory.GetPumpTestRepository().GetPumpTestList(date, recordType);
        }
    }
}
