/*
 * Passes a date and MxDEMType to the cash drop repository, giving the enum member's name as the
 * record type; GetCashDrop returns ordinary drops and GetFinalCashDrop returns Type 2 drops.
 */
using Brinofen.POS.Breeze.BusinessObjects;
using System;

namespace Brinofen.POS.Breeze.Services
{
    public class CashDropService
    {
        public static CashDropList GetCashDrop(DateTime date, MxDEMType type)
        {
            return IocHelper.BreezeFactory.GetCashDropsRepository().GetCashDropsList(date, type.ToString());
        }

        public static CashDropList GetFinalCashDrop(DateTime date, MxDEMType type)
        {
            return IocHelper.BreezeFactory.GetCashDropsRepository().GetFinalCashDropsList(date, type.ToString());
        }
    }
}
